' Builds a per-department Excel report from the measurement workbook when the department button is
' clicked. The handler copies Full.xls to a working copy and copies a template to a dated
' destination file. Through late-bound Excel automation it reads the department's people from
' "Personal Particulars" and their readings from "All". It writes one "Full Records" row per
' person that pairs their first and last reading in sheet order, then puts max, min and average of
' the latest values on the "Report" sheet. Any failure is shown in a message box after Excel is
' quit with alerts off.
Imports System.IO

Partial Public Class fmDaisy
    Inherits System.Windows.Forms.Form

    Private Sub bnDept_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles bnDept.Click

        Dim DeptSearch As String = InputBox("Enter the Dept. name:", "Report Generation")


        ' A cancelled or empty input box gives a zero-length string, so nothing runs and the
        ' cursor is left unchanged.
        If DeptSearch.Length > 0 Then

            ' Both the search text and each department cell are upper-cased before comparing, so
            ' matching ignores case.
            DeptSearch = DeptSearch.ToUpper

            Dim AllLines As Integer
            Dim PrevLines As Integer
            Dim DeptLines, MeasureLines, MeasureCount As Integer
            Dim Person(-1) As Personal
            Dim Measure(-1) As Measurement
            Dim i, t, u As Integer
            Dim ExcSht As Object
            Dim MaxHt, MaxWt, MaxBMI, MinHt, MinWt, MinBMI, targetval, MaxChange, MinChange, TotalHt, TotalWt, TotalBMI As Single
            Dim NextRec As Boolean
            Dim ValidName As Boolean
            Dim IndividualPerson As Personal
            Dim IndividualMeasure As Measurement
            Dim PrevFile, DestFile As String
            Dim PrevReport, AllReport As Integer
            Dim ValidRows As Integer

            Try
            PrevFile = My.Application.Info.DirectoryPath & "\" & "Pre Full Report.xls"
            ' The file name carries the department and the current date, so a second run for the
            ' same department on the same day replaces the earlier report.
            DestFile = My.Application.Info.DirectoryPath & "\" & DeptSearch & " Report " & DateString & ".xls"

            ' File.Copy is called without overwrite and throws if its target exists, so both files
            ' are deleted first.
            If IO.File.Exists(PrevFile) Then IO.File.Delete(PrevFile)
            If IO.File.Exists(DestFile) Then IO.File.Delete(DestFile)

            File.Copy(My.Application.Info.DirectoryPath & "\Full.xls", PrevFile)

            If IsWHO Then
                File.Copy(My.Application.Info.DirectoryPath & "\Templates\Full Report.xls", DestFile)
            Else
                File.Copy(My.Application.Info.DirectoryPath & "\Templates\Full Report S.xls", DestFile)
            End If


            MeasureLines = 0

            Me.Cursor = Cursors.WaitCursor
            PrevFile = My.Application.Info.DirectoryPath & "\" & "Pre Full Report.xls"

            If IO.File.Exists(PrevFile) Then IO.File.Delete(PrevFile)
            File.Copy(My.Application.Info.DirectoryPath & "\Full.xls", PrevFile)

            ' Excel reads from the working copy, not Full.xls itself, and that copy is deleted
            ' once the report is saved.
            ExcSht = CreateObject("Excel.Application")
            ExcSht.Workbooks.Open(PrevFile)
            ' Rows are read from row 1 up to the used-range row count, so the first row is read
            ' too. It is kept only if its first cell equals the department name.
            AllLines = ExcSht.worksheets("Personal Particulars").usedrange.rows.count
            PrevLines = AllLines - 1

            ValidRows = 0

            For PrevReport = 0 To PrevLines


                IndividualPerson = New Personal
                IndividualPerson.DeptName = ExcSht.worksheets("Personal Particulars").cells(PrevReport + 1, 1).value
                IndividualPerson.IDNum = ExcSht.Worksheets("Personal Particulars").Cells(PrevReport + 1, 2).value
                IndividualPerson.PersonalName = ExcSht.Worksheets("Personal Particulars").Cells(PrevReport + 1, 3).value


                ' The null-conditional call keeps a blank department cell from throwing, and such
                ' a cell cannot equal the non-empty search text.
                If IndividualPerson.DeptName?.ToUpper = DeptSearch Then

                    ' Person starts with no elements (upper bound -1) and grows by one slot for
                    ' each match, so ValidRows always equals its length.
                    ReDim Preserve Person(ValidRows)
                    Person(ValidRows) = IndividualPerson
                    ValidRows = ValidRows + 1

                End If

            Next

            DeptLines = ValidRows

            '---Get data from Measurement---

            AllLines = ExcSht.worksheets("All").usedrange.rows.count
            ' Readings begin at row 2, below a header. For example, a used range of 5 rows gives
            ' indexes 0 to 3, which read rows 2 to 5.
            MeasureLines = AllLines - 2

            '---Loop through all entries in Measurement---

            For PrevReport = 0 To MeasureLines

                IndividualMeasure = New Measurement
                IndividualMeasure.IDNum = ExcSht.Worksheets("All").Cells(PrevReport + 2, 1).value

                ' A reading is kept only when its ID belongs to a person of the department. If the
                ' same ID appears twice in Person, the reading is appended once for each
                ' occurrence.
                For ValidRows = 0 To DeptLines - 1

                    If IndividualMeasure.IDNum = Person(ValidRows).IDNum Then
                        ''Retrieve user measurement data if found in Personal Particulars
                        IndividualMeasure.UserHt = ExcSht.Worksheets("All").Cells(PrevReport + 2, 2).value
                        IndividualMeasure.UserWt = ExcSht.Worksheets("All").Cells(PrevReport + 2, 3).value
                        IndividualMeasure.UserBMI = ExcSht.Worksheets("All").Cells(PrevReport + 2, 4).value
                        IndividualMeasure.UserStatus = ExcSht.Worksheets("All").Cells(PrevReport + 2, 5).value
                        IndividualMeasure.UserRange = ExcSht.Worksheets("All").Cells(PrevReport + 2, 6).value
                        IndividualMeasure.UserTarget = ExcSht.Worksheets("All").Cells(PrevReport + 2, 7).value
                        IndividualMeasure.MeasurementDate = ExcSht.Worksheets("All").Cells(PrevReport + 2, 8).value

                        ReDim Preserve Measure(MeasureCount)
                        Measure(MeasureCount) = IndividualMeasure
                        MeasureCount = MeasureCount + 1

                    End If

                Next ValidRows

            Next PrevReport

            ' The source workbook is closed and Excel quit before a new instance opens the
            ' destination, so only one workbook is open at a time.
            ExcSht.Workbooks(1).Close()
            ExcSht.Quit()
            ExcSht = CreateObject("Excel.Application")

            '---Open up the Full Report.xls---

            ExcSht.Workbooks.Open(DestFile)

            ' Header cells of the report: organisation name, today's date and the searched
            ' department.
            ExcSht.Worksheets("Report").Cells(1, 2) = My.Settings.OrgName
            ExcSht.Worksheets("Report").Cells(2, 2) = Now.Date
            ExcSht.Worksheets("Report").Cells(1, 4) = "Department"
            ExcSht.Worksheets("Report").Cells(1, 5) = DeptSearch

            '---To update the Full Report.xls with the most recent Measurement---

            For PrevReport = 0 To Measure.Count - 1

                ' NextRec is set when this ID already occurred earlier in Measure, so each
                ' person is written once, at their first reading.
                NextRec = False

                For u = 0 To PrevReport - 1

                    If Measure(u).IDNum = Measure(PrevReport).IDNum Then
                        NextRec = True
                        Exit For
                    End If

                Next

                If Not NextRec Then

                    ' AllReport counts the people written so far, and their rows start at row 2 of
                    ' "Full Records".
                    AllReport = AllReport + 1
                    ValidName = False

                    For i = 0 To PrevLines - 1
                        If Person(i).IDNum = Measure(PrevReport).IDNum Then
                            ValidName = True
                            Exit For
                        End If

                    Next

                    If ValidName Then

                        ExcSht.Worksheets("Full Records").Cells(AllReport + 1, 1) = Person(i).PersonalName

                    Else

                        ExcSht.Worksheets("Full Records").Cells(AllReport + 1, 1) = Measure(PrevReport).IDNum

                    End If

                    ' Columns 2 to 5 hold this person's first reading in sheet order, not
                    ' necessarily the earliest date.
                    ExcSht.Worksheets("Full Records").Cells(AllReport + 1, 2) = Measure(PrevReport).MeasurementDate
                    ExcSht.Worksheets("Full Records").Cells(AllReport + 1, 3) = Measure(PrevReport).UserHt
                    ExcSht.Worksheets("Full Records").Cells(AllReport + 1, 4) = Measure(PrevReport).UserWt
                    ExcSht.Worksheets("Full Records").Cells(AllReport + 1, 5) = Measure(PrevReport).UserBMI


                    ' Index Count-1-t walks the list from the end, so the first hit is the
                    ' person's last reading. For IDs [A, B, A] and PrevReport 0, t=0 lands on
                    ' index 2. A person with one reading finds that same reading again.
                    For t = 0 To Measure.Count - 1

                        If Measure(Measure.Count - 1 - t).IDNum = Measure(PrevReport).IDNum Then

                            ExcSht.Worksheets("Full Records").Cells(AllReport + 1, 6) = Measure(Measure.Count - 1 - t).MeasurementDate
                            ExcSht.Worksheets("Full Records").Cells(AllReport + 1, 7) = Measure(Measure.Count - 1 - t).UserHt
                            ExcSht.Worksheets("Full Records").Cells(AllReport + 1, 8) = Measure(Measure.Count - 1 - t).UserWt
                            ExcSht.Worksheets("Full Records").Cells(AllReport + 1, 9) = Measure(Measure.Count - 1 - t).UserBMI
                            ExcSht.Worksheets("Full Records").Cells(AllReport + 1, 10) = Measure(Measure.Count - 1 - t).UserStatus
                            ExcSht.Worksheets("Full Records").Cells(AllReport + 1, 11) = Measure(Measure.Count - 1 - t).UserRange

                            ' A target that does not parse as a number leaves column 12 blank.
                            If Single.TryParse(Measure(Measure.Count - 1 - t).UserTarget, targetval) Then

                                ExcSht.Worksheets("Full Records").Cells(AllReport + 1, 12) = Format(targetval, "0.0")

                            End If

                            ' The change is last weight minus first weight. For example, 70.0 then
                            ' 68.5 writes "-1.5". A zero change, which includes a single reading,
                            ' leaves column 13 blank.
                            If (Measure(Measure.Count - 1 - t).UserWt - Measure(PrevReport).UserWt) <> 0 Then

                                ExcSht.Worksheets("Full Records").Cells(AllReport + 1, 13) = Format(Measure(Measure.Count - 1 - t).UserWt - Measure(PrevReport).UserWt, "0.0")

                            End If

                            Exit For

                        End If

                    Next t

                End If

            Next
            ' With no one written, the averages below would divide by zero. The exception is
            ' caught below and its text is shown.
            If AllReport = 0 Then Throw New Exception("No readings for " & DeptSearch)

            ' Maximums start at 0 (the weight change's at -1000) and minimums at 1000, so a reading
            ' above 1000 never becomes a minimum.
            MaxHt = 0 : MinHt = 1000 : MaxWt = 0 : MinWt = 1000 : MaxBMI = 0 : MinBMI = 1000 : MaxChange = -1000 : MinChange = 1000 : TotalHt = 0 : TotalWt = 0 : TotalBMI = 0

            ' The statistics use the latest reading in columns 7 to 9 and the change in column 13,
            ' read back from the sheet just written.
            For PrevReport = 1 To AllReport

                TotalHt = TotalHt + ExcSht.Worksheets("Full Records").Cells(PrevReport + 1, 7).value
                TotalWt = TotalWt + ExcSht.Worksheets("Full Records").Cells(PrevReport + 1, 8).value
                TotalBMI = TotalBMI + ExcSht.Worksheets("Full Records").Cells(PrevReport + 1, 9).value

                If MinHt > ExcSht.Worksheets("Full Records").Cells(PrevReport + 1, 7).value Then MinHt = ExcSht.Worksheets("Full Records").Cells(PrevReport + 1, 7).value
                If ExcSht.Worksheets("Full Records").Cells(PrevReport + 1, 7).value > MaxHt Then MaxHt = ExcSht.Worksheets("Full Records").Cells(PrevReport + 1, 7).value
                If MinWt > ExcSht.Worksheets("Full Records").Cells(PrevReport + 1, 8).value Then MinWt = ExcSht.Worksheets("Full Records").Cells(PrevReport + 1, 8).value
                If ExcSht.Worksheets("Full Records").Cells(PrevReport + 1, 8).value > MaxWt Then MaxWt = ExcSht.Worksheets("Full Records").Cells(PrevReport + 1, 8).value
                If MinBMI > ExcSht.Worksheets("Full Records").Cells(PrevReport + 1, 9).value Then MinBMI = ExcSht.Worksheets("Full Records").Cells(PrevReport + 1, 9).value
                If ExcSht.Worksheets("Full Records").Cells(PrevReport + 1, 9).value > MaxBMI Then MaxBMI = ExcSht.Worksheets("Full Records").Cells(PrevReport + 1, 9).value
                If MinChange > ExcSht.Worksheets("Full Records").Cells(PrevReport + 1, 13).value Then MinChange = ExcSht.Worksheets("Full Records").Cells(PrevReport + 1, 13).value
                If ExcSht.Worksheets("Full Records").Cells(PrevReport + 1, 13).value > MaxChange Then MaxChange = ExcSht.Worksheets("Full Records").Cells(PrevReport + 1, 13).value

            Next PrevReport

            ' In these .NET custom formats, "m" and "kg" are not format specifiers and come out as
            ' literal text. For example, 1.756 gives "1.76m".
            ExcSht.Worksheets("Report").Cells(6, 2) = MaxHt.ToString("0.00m")
            ExcSht.Worksheets("Report").Cells(6, 4) = MinHt.ToString("0.00m")
            ' The average divides by the number of people, not readings. For example, 1.60 and
            ' 1.80 give 3.40 / 2 = "1.70m".
            ExcSht.Worksheets("Report").Cells(6, 6) = Format(TotalHt / AllReport, "0.00") & "m"

            ExcSht.Worksheets("Report").Cells(7, 2) = MaxWt.ToString("0.0kg")
            ExcSht.Worksheets("Report").Cells(7, 4) = MinWt.ToString("0.0kg")
            ExcSht.Worksheets("Report").Cells(7, 6) = Format(TotalWt / AllReport, "0.0") & "kg"

            ExcSht.Worksheets("Report").Cells(8, 2) = MaxBMI.ToString("0.00")
            ExcSht.Worksheets("Report").Cells(8, 4) = MinBMI.ToString("0.00")
            ExcSht.Worksheets("Report").Cells(8, 6) = Format(TotalBMI / AllReport, "0.00")

            ' Rows 10 and 11 hold the largest and smallest weight change across the department.
            ExcSht.Worksheets("Report").Cells(10, 2) = MaxChange.ToString("0.0kg")
            ExcSht.Worksheets("Report").Cells(11, 2) = MinChange.ToString("0.0kg")


            ExcSht.Workbooks(1).Save()
            ExcSht.Workbooks(1).Close()
            ExcSht.Quit()
            ExcSht = Nothing

            ' PrevFile still names the working copy, which is no longer needed once the
            ' destination is saved.
            IO.File.Delete(PrevFile)

            pbReport.Visible = False

            MsgBox("Report stored as " & DestFile, MsgBoxStyle.Information, "Report Generated")
            Catch ex As Exception
                ' Both statements belong to the single-line If. With alerts off, Quit closes Excel
                ' without a save prompt and leaves unsaved changes behind.
                If ExcSht IsNot Nothing Then ExcSht.DisplayAlerts = False : ExcSht.Quit()
                MsgBox(ex.Message, MsgBoxStyle.Exclamation, "Report Generation")
            End Try

            ' The cursor is reset after the Try, so it runs on both the success and the error
            ' path.
            Me.Cursor = Cursors.Arrow

        End If

    End Sub


End Class
