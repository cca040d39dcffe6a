' Builds a summary report workbook through late-bound Excel automation when the full-report button
' is clicked. The handler copies the data workbook to a working file and loads its measurement
' rows and its ID-to-name rows into arrays. It then closes that Excel instance and opens a copy of
' a report template in a new one. Each distinct ID gets one row on the Full Records sheet with its
' first and last readings. The Report sheet then gets maxima, minima and averages computed back
' from those rows, and any exception quits Excel and shows its message.
Imports System.IO

Partial Public Class fmDaisy
    Inherits System.Windows.Forms.Form

    Private Sub bnFull_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles bnFull.Click
        ' Declared without a type, so it is Object and every Excel call below is resolved at run
        ' time. It sits outside the Try so the Catch can still reach and quit Excel.
        Dim xlApp
        Try

            Dim UserNums As Integer
            Dim i As Integer
            Dim UserNamesNum As Integer
            Dim p As Integer
            Dim x As Integer
            Dim RecCounter As Integer

            Dim xlfile As String

            Dim rpt As String
            Dim UserData As Integer, PerData As Integer

            Dim FullReportRec() As Measurement
            Dim PerReportRec() As Personal
            Dim UserTarget As Single

            Dim TotalHt As Single, TotalWt As Single, TotalBMI As Single
            Dim MinHt As Single, MinWt As Single, MinBMI As Single, MinChange As Single
            Dim MaxHt As Single, MaxWt As Single, MaxBMI As Single, MaxChange As Single

            Dim NextRec As Boolean
            Cursor = Cursors.WaitCursor
            ' The source workbook is read only through this working copy, which is deleted after
            ' the report is saved.
            xlfile = My.Application.Info.DirectoryPath & "\Pre Full Report.xls"
            rpt = My.Application.Info.DirectoryPath & "\Report " & DateString & ".xls"
            ' File.Copy without overwrite throws if the target exists, so any leftover working
            ' copy or report is removed first. DateString puts the date in the report name, so a
            ' second run on the same day replaces the first.
            If File.Exists(xlfile) Then File.Delete(xlfile)
            If File.Exists(rpt) Then File.Delete(rpt)
            File.Copy(My.Application.Info.DirectoryPath & "\Full.xls", xlfile)
            ' IsWHO picks which of the two templates the report is built on.
            If IsWHO Then
                File.Copy(My.Application.Info.DirectoryPath & "\Templates\Full Report.xls", rpt)
            Else
                File.Copy(My.Application.Info.DirectoryPath & "\Templates\Full Report S.xls", rpt)
            End If

            xlApp = CreateObject("Excel.Application")
            xlApp.Workbooks.Open(xlfile)
            ' The UsedRange row count includes the header in row 1. With 5 used rows, UserNums is
            ' 3 and the loop below reads sheet rows 2 to 5 into indices 0 to 3.
            UserData = xlApp.worksheets("All").usedrange.rows.count
            ReDim FullReportRec(UserData - 1)
            UserNums = UserData - 2
            pbReport.Visible = True

            pbReport.Minimum = 0
            pbReport.Maximum = UserNums

            For i = 0 To UserNums
                pbReport.Value = i
                Dim AllRec As New Measurement
                'Loads the record
                AllRec.IDNum = xlApp.Worksheets("All").cells(i + 2, 1).value
                AllRec.UserHt = xlApp.Worksheets("All").cells(i + 2, 2).value
                AllRec.UserWt = xlApp.Worksheets("All").cells(i + 2, 3).value
                AllRec.UserBMI = xlApp.Worksheets("All").cells(i + 2, 4).value
                AllRec.UserStatus = xlApp.Worksheets("All").cells(i + 2, 5).value
                AllRec.UserRange = xlApp.Worksheets("All").cells(i + 2, 6).value
                AllRec.UserTarget = xlApp.Worksheets("All").cells(i + 2, 7).value
                AllRec.MeasurementDate = xlApp.Worksheets("All").cells(i + 2, 8).value
                FullReportRec(i) = AllRec
            Next
            ' This sheet is read from row 1, with the ID in column 2 and the name in column 3. Row
            ' 1 lands at index 0, which the name lookup below skips.
            PerData = xlApp.worksheets("Personal Particulars").usedrange.rows.count
            ReDim PerReportRec(PerData - 1)
            UserNamesNum = PerData - 1
            pbReport.Minimum = 0
            pbReport.Maximum = UserNamesNum
            For i = 0 To UserNamesNum
                pbReport.Value = i
                Dim PerRec As New Personal
                PerRec.IDNum = xlApp.Worksheets("Personal Particulars").Cells(i + 1, 2).value
                PerRec.PersonalName = xlApp.Worksheets("Personal Particulars").Cells(i + 1, 3).value
                PerReportRec(i) = PerRec
            Next
            ' The source workbook is closed and its Excel instance quit before a fresh instance
            ' opens the report copy.
            xlApp.Workbooks(1).Close()
            xlApp.Quit()
            xlApp = CreateObject("Excel.Application")
            xlApp.Workbooks.Open(rpt)

            xlApp.Worksheets("Report").Cells(1, 2).Value = My.Settings.OrgName
            xlApp.Worksheets("Report").Cells(2, 2).Value = Now.Date


            ' RecCounter counts distinct IDs and also sets the output row, written at RecCounter +
            ' 1 below the Full Records header.
            RecCounter = 0
            pbReport.Minimum = 0
            pbReport.Maximum = UserNums
            For i = 0 To UserNums
                pbReport.Value = i

                NextRec = False

                ' Only the first index of each ID writes a report row, so RecCounter ends up as
                ' the number of distinct IDs.
                For p = 0 To i - 1
                    If FullReportRec(p).IDNum = FullReportRec(i).IDNum Then
                        NextRec = True
                        Exit For
                    End If
                Next
                If Not NextRec Then

                    RecCounter += 1

                    'Checked Present 
                    Dim UserPresent As Boolean = False
                    ' On a match, Exit For leaves x at that index for the name write. Without a
                    ' match, the ID itself goes in column 1.
                    For x = 1 To UserNamesNum
                        'If reachs record then exit for 
                        If PerReportRec(x).IDNum = FullReportRec(i).IDNum Then
                            UserPresent = True
                            Exit For
                        End If
                    Next


                    'Fill in Name

                    If UserPresent = True Then
                        xlApp.Worksheets("Full Records").Cells(RecCounter + 1, 1).Value = PerReportRec(x).PersonalName
                    Else
                        xlApp.Worksheets("Full Records").Cells(RecCounter + 1, 1).Value = FullReportRec(i).IDNum
                    End If
                    ' Columns 2 to 5 take the ID's first reading, since index i is its earliest
                    ' position in the array.
                    xlApp.Worksheets("Full Records").Cells(RecCounter + 1, 2).Value = FullReportRec(i).MeasurementDate

                    xlApp.Worksheets("Full Records").Cells(RecCounter + 1, 3).Value = FullReportRec(i).UserHt
                    xlApp.Worksheets("Full Records").Cells(RecCounter + 1, 4).Value = FullReportRec(i).UserWt
                    xlApp.Worksheets("Full Records").Cells(RecCounter + 1, 5).Value = FullReportRec(i).UserBMI


                    ' Scans from the last index back, so the first match is the ID's last row in
                    ' the sheet, and that row fills columns 6 to 13. The scan always stops by
                    ' reaching i at the latest. For IDs A, B, A at indices 0 to 2, A's row is
                    ' built from indices 0 and 2 and B's from index 1.
                    For j = 0 To UserNums

                        If FullReportRec(UserNums - j).IDNum = FullReportRec(i).IDNum Then
                            xlApp.Worksheets("Full Records").Cells(RecCounter + 1, 6).Value = FullReportRec(UserNums - j).MeasurementDate
                            xlApp.Worksheets("Full Records").Cells(RecCounter + 1, 7).Value = FullReportRec(UserNums - j).UserHt
                            xlApp.Worksheets("Full Records").Cells(RecCounter + 1, 8).Value = FullReportRec(UserNums - j).UserWt
                            xlApp.Worksheets("Full Records").Cells(RecCounter + 1, 9).Value = FullReportRec(UserNums - j).UserBMI
                            xlApp.Worksheets("Full Records").Cells(RecCounter + 1, 10).Value = FullReportRec(UserNums - j).UserStatus
                            xlApp.Worksheets("Full Records").Cells(RecCounter + 1, 11).Value = FullReportRec(UserNums - j).UserRange

                            ' The target goes in column 12 only when it parses as a number, shown
                            ' with one decimal.
                            If Single.TryParse(FullReportRec(UserNums - j).UserTarget, UserTarget) Then
                                xlApp.Worksheets("Full Records").Cells(RecCounter + 1, 12).Value = Format(UserTarget, "0.0")
                            End If

                            ' Column 13 holds the last weight minus the first and is left blank
                            ' when they are equal. A first weight of 70 and a last of 68 gives
                            ' -2.0.
                            If Not (FullReportRec(UserNums - j).UserWt - FullReportRec(i).UserWt) = 0 Then
                                xlApp.Worksheets("Full Records").Cells(RecCounter + 1, 13).Value = Format(FullReportRec(UserNums - j).UserWt - FullReportRec(i).UserWt, "0.0")
                            End If
                            Exit For
                        End If
                    Next
                End If
            Next
            ' This check also keeps the averages below from dividing by zero.
            If RecCounter = 0 Then Throw New Exception("No readings in Full.xls")

            'Summary       
            MaxHt = 0
            ' Each Min value starts at 1000 and is lowered to the smallest value seen. Each Max
            ' value starts at 0 (the weight change's at -1000) and is raised to the largest value
            ' seen. A Min result can never go above 1000.
            MinHt = 1000
            MaxWt = 0
            MinWt = 1000
            MaxBMI = 0
            MinBMI = 1000
            MaxChange = -1000
            MinChange = 1000

            TotalHt = 0
            TotalWt = 0
            TotalBMI = 0

            ' Totals and extremes are read back from the Full Records rows just written. They use
            ' the last-reading columns 7 to 9 and the change in column 13, so each ID counts once.
            For i = 1 To RecCounter
                TotalHt += xlApp.Worksheets("Full Records").Cells(i + 1, 7).value
                TotalWt += xlApp.Worksheets("Full Records").Cells(i + 1, 8).value
                TotalBMI += xlApp.Worksheets("Full Records").Cells(i + 1, 9).value

                If MinHt > xlApp.Worksheets("Full Records").Cells(i + 1, 7).value Then MinHt = xlApp.Worksheets("Full Records").Cells(i + 1, 7).value
                If xlApp.Worksheets("Full Records").Cells(i + 1, 7).value > MaxHt Then MaxHt = xlApp.Worksheets("Full Records").Cells(i + 1, 7).value

                If MinWt > xlApp.Worksheets("Full Records").Cells(i + 1, 8).value Then MinWt = xlApp.Worksheets("Full Records").Cells(i + 1, 8).value
                If xlApp.Worksheets("Full Records").Cells(i + 1, 8).value > MaxWt Then MaxWt = xlApp.Worksheets("Full Records").Cells(i + 1, 8).value

                If MinBMI > xlApp.Worksheets("Full Records").Cells(i + 1, 9).value Then MinBMI = xlApp.Worksheets("Full Records").Cells(i + 1, 9).value
                If xlApp.Worksheets("Full Records").Cells(i + 1, 9).value > MaxBMI Then MaxBMI = xlApp.Worksheets("Full Records").Cells(i + 1, 9).value

                If MinChange > xlApp.Worksheets("Full Records").Cells(i + 1, 13).value Then MinChange = xlApp.Worksheets("Full Records").Cells(i + 1, 13).value
                If xlApp.Worksheets("Full Records").Cells(i + 1, 13).value > MaxChange Then MaxChange = xlApp.Worksheets("Full Records").Cells(i + 1, 13).value

            Next i

            ' Letters after the digit placeholders are copied literally, so a height of 1.756
            ' shows as 1.76m.
            xlApp.Worksheets("Report").Cells(6, 2).Value = MaxHt.ToString("0.00m")
            xlApp.Worksheets("Report").Cells(6, 4).Value = MinHt.ToString("0.00m")
            ' Averages divide by the number of distinct IDs, so last heights of 1.6 and 1.8 give
            ' 1.70m.
            xlApp.Worksheets("Report").Cells(6, 6).Value = Format(TotalHt / RecCounter, "0.00") & "m"
            xlApp.Worksheets("Report").Cells(7, 2).Value = MaxWt.ToString("0.0kg")
            xlApp.Worksheets("Report").Cells(7, 4).Value = MinWt.ToString("0.0kg")
            xlApp.Worksheets("Report").Cells(7, 6).Value = Format(TotalWt / RecCounter, "0.0") & "kg"
            xlApp.Worksheets("Report").Cells(8, 2).Value = MaxBMI.ToString("0.00")
            xlApp.Worksheets("Report").Cells(8, 4).Value = MinBMI.ToString("0.00")
            xlApp.Worksheets("Report").Cells(8, 6).Value = Format(TotalBMI / RecCounter, "0.00")
            xlApp.Worksheets("Report").Cells(10, 2).Value = MaxChange.ToString("0.00kg")
            xlApp.Worksheets("Report").Cells(11, 2).Value = MinChange.ToString("0.00kg")

            ' Workbooks(1) is the report copy, the only workbook this instance opened.
            xlApp.Workbooks(1).Save()
            xlApp.Workbooks(1).Close()
            xlApp.Quit()
            xlApp = Nothing
            File.Delete(xlfile)
            pbReport.Visible = False
            MsgBox("Report stored as " & rpt, vbInformation, "Report Generated")


        Catch ex As Exception
            ' DisplayAlerts is turned off so Quit does not stop on a save prompt for the unsaved
            ' report. Both statements belong to the single-line If.
            If xlApp IsNot Nothing Then xlApp.DisplayAlerts = False : xlApp.Quit()
            pbReport.Visible = False
            MsgBox(ex.Message, MsgBoxStyle.Exclamation, "Report Generation")
        End Try
        ' The cursor is restored both after success and after any failure.
        Cursor = Cursors.Arrow
    End Sub

End Class
