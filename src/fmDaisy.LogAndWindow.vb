Partial Public Class fmDaisy
    Inherits System.Windows.Forms.Form

    Private Sub UpdateExcel(ByVal strID As String, _
                                 ByVal sngHt As Single, _
                                 ByVal sngWt As Single, _
                                 ByVal sngBMI As Single, _
                                 ByVal strStatus As String, _
                                 ByVal sngTarget As Single, _
                                 ByVal strrange As String)
        Dim intRow As Integer
        Dim wk As Object
        ' On any failure the record is not saved: the workbook is closed and a message says so.
        Try
            objXls.workbooks.open(My.Application.Info.DirectoryPath & "\Full.xls")

            ' New row is the used-range row count plus one, e.g. 5 used rows puts this record in
            ' row 6.
            intRow = objXls.worksheets(1).usedrange.rows.count + 1

            objXls.worksheets(1).cells(intRow, 1) = strID
            objXls.worksheets(1).cells(intRow, 2) = sngHt
            objXls.worksheets(1).cells(intRow, 3) = sngWt
            objXls.worksheets(1).cells(intRow, 4) = sngBMI
            objXls.worksheets(1).cells(intRow, 5) = strStatus
            objXls.worksheets(1).cells(intRow, 6) = Replace(strrange, " kg", "")
            ' Zero means no target, so column 7 stays empty.
            If sngTarget <> 0 Then
                objXls.worksheets(1).cells(intRow, 7) = sngTarget
            End If
            objXls.worksheets(1).cells(intRow, 8) = Now.Date
            objXls.worksheets(1).cells(intRow, 9) = TimeOfDay

            ' Turning off alerts keeps Save from waiting on an Excel prompt.
            objXls.DisplayAlerts = False

            ' This saves every workbook open in this Excel instance, not only Full.xls.
            For Each wk In objXls.Workbooks
                wk.Save()
            Next

            objXls.Workbooks.Close
            Exit Sub
        Catch e As Exception
            If objXls IsNot Nothing Then objXls.DisplayAlerts = False : objXls.Workbooks.Close
            MsgBox("Reading not saved in Full.xls: " & e.Message, MsgBoxStyle.Exclamation, "B1000-M")
        End Try
    End Sub

    Private Sub bnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles bnCancel.Click
        tabCtrl.SelectTab(tabMeasurement)

    End Sub

    Private Sub bnQuit_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles bnQuit.Click
        Me.Close()
        End
    End Sub

    Private Sub bnHide_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles bnHide.Click
        ' minimise form to tray
        Try
            icoDaisy.Visible = True
            mnu = New ContextMenu
            ' Because these fields are WithEvents, assigning new items rewires their Handles
            ' clauses on every hide.
            menuItem1 = New MenuItem
            menuItem2 = New MenuItem
            ' menuItem2 is added first, so Restore is listed above Exit.
            mnu.MenuItems.AddRange(New MenuItem() {menuItem2})
            mnu.MenuItems.AddRange(New MenuItem() {menuItem1})
            'Add some text to the items on the menu. 
            menuItem1.Index = 1
            menuItem1.Text = "Exit"
            menuItem2.Index = 0
            menuItem2.Text = "Restore"
            'assign the menu to the tray icon 
            icoDaisy.ContextMenu = mnu
            WindowState = FormWindowState.Minimized
            System.Threading.Thread.Sleep(200)
            ShowInTaskbar = False
            Me.Visible = False

        Catch ex As Exception
            'no ui
        End Try
    End Sub

    ''' <summary>
    ''' Close runs the form's cleanup before End; the tray icon is disposed first.
    ''' </summary>
    Private Sub menuItem1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles menuItem1.Click
        ' dispose the icoDaisy on Exit 
        icoDaisy.Dispose()
        Me.Close()
        End

    End Sub

    Private Sub menuItem2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles menuItem2.Click
        ' restore form from tray icon
        ShowInTaskbar = True
        Me.Visible = True
        WindowState = FormWindowState.Normal
        icoDaisy.Visible = False

    End Sub

End Class
