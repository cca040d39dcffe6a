Imports NPOI.SS.UserModel

Public Class ReportTests

    ''' <summary>Replaces the data rows of a sheet of Full.xls with the given rows.</summary>
    Private Shared Sub Fill(ByVal sheet As String, ParamArray rows As Object()())
        ' Reads the whole workbook into memory and closes the file first, because File.Create
        ' below rewrites the same path.
        Dim path = IO.Path.Combine(Folder, "Full.xls")
        Dim book As NPOI.HSSF.UserModel.HSSFWorkbook
        Using s = IO.File.OpenRead(path)
            book = New NPOI.HSSF.UserModel.HSSFWorkbook(s)
        End Using
        Dim sh = book.GetSheet(sheet)
        ' Deletes data rows from the bottom up and keeps row 0 as the header; rows that were never
        ' written come back as Nothing and are skipped.
        For r = sh.LastRowNum To 1 Step -1
            If sh.GetRow(r) IsNot Nothing Then sh.RemoveRow(sh.GetRow(r))
        Next
        ' Date values get this style so the cell carries a date format rather than a bare serial
        ' number.
        Dim dates = book.CreateCellStyle()
        dates.DataFormat = 14
        For r = 0 To rows.Length - 1
            Dim row = sh.CreateRow(r + 1)
            For c = 0 To rows(r).Length - 1
                Dim v = rows(r)(c)
                ' Strings and Dates are written as they are, and any other value as a Double;
                ' Nothing leaves the cell out, as for S5's missing department.
                If TypeOf v Is String Then
                    row.CreateCell(c).SetCellValue(CStr(v))
                ElseIf TypeOf v Is Date Then
                    row.CreateCell(c).SetCellValue(CDate(v))
                    row.GetCell(c).CellStyle = dates
                ElseIf v IsNot Nothing Then
                    row.CreateCell(c).SetCellValue(CDbl(v))
                End If
            Next
        Next
        Using s = IO.File.Create(path)
            book.Write(s)
        End Using
    End Sub

    ''' <summary>
    ''' Takes 1-based row and column like a spreadsheet. A missing row or cell gives Nothing and
    ''' text comes back as a String. Anything else comes back as a number rounded to four places, so
    ''' dates compare as OADate values.
    ''' </summary>
    Private Shared Function Cell(ByVal sh As ISheet, ByVal r As Integer, ByVal c As Integer) As Object
        Dim x = sh.GetRow(r - 1)?.GetCell(c - 1)
        If x Is Nothing Then Return Nothing
        If x.CellType = CellType.String Then Return x.StringCellValue
        Return Math.Round(x.NumericCellValue, 4)
    End Function

    Private Shared Function Reports() As String()
        Return IO.Directory.GetFiles(Folder, "*Report " & DateString & ".xls").Select(Function(p) IO.Path.GetFileName(p)).ToArray()
    End Function

    ''' <summary>S1 reads twice (first and latest) and has a birthday tomorrow, S2 reads once in the
    ''' first row, S3 has no particulars, S5 no department.</summary>
    Private Shared Function Start(ByVal who As Boolean) As Daisy.fmDaisy
        ' Earlier reports are deleted so that Reports() sees only the files this test creates.
        For Each p In IO.Directory.GetFiles(Folder, "*Report*.xls")
            IO.File.Delete(p)
        Next
        ' The columns follow the log layout checked in ReadingTests: ID, height, weight, BMI,
        ' status, range, target, date.
        Fill("All", New Object() {"S2", 1.8, 90.0, 27.8, "Overweight", "59.9 - 81", -9.0, #1/5/2026#},
                    New Object() {"S1", 1.6, 70.0, 27.3, "Overweight", "47.4 - 64", -6.0, #1/6/2026#},
                    New Object() {"S3", 1.5, 40.0, 17.8, "Underweight", "41.6 - 56.3", 1.6, #1/7/2026#},
                    New Object() {"S1", 1.6, 72.0, 28.1, "Overweight", "47.4 - 64", -8.0, #2/6/2026#})
        ' S1's birth date is tomorrow, 36 years back, so the birthday hasn't come yet and the
        ' expected age is 35.
        Fill("Personal Particulars", New Object() {"ENG", "S1", "Ann Tan", Now.Date.AddDays(1).AddYears(-36)},
                                     New Object() {"HR", "S4", "Cal Lim", #4/1/1980#},
                                     New Object() {Nothing, "S5", "Dee Ng", #6/1/1992#},
                                     New Object() {"ENG", "S2", "Bob Ong", #5/1/1985#})
        Daisy.My.Settings.PortName = 0
        Daisy.My.Settings.OrgName = "Acme"
        Daisy.My.Settings.WHO = who
        Return StartForm()
    End Function

    ''' <summary>
    ''' S1's latest reading is 72 kg at BMI 28.1. Its WHO target is 64−72 = −8.0 kg and its
    ''' Singapore target is 58.9−72 = −13.1 kg.
    ''' </summary>
    <Theory>
    <InlineData(True, "Overweight", "-8.0kg", "47.4kg - 64.0kg")>
    <InlineData(False, "High Risk", "-13.1kg", "47.4kg - 58.9kg")>
    Public Sub IndividualReportForAnIdWithTwoReadings(ByVal who As Boolean, ByVal status As String, ByVal target As String, ByVal range As String)
        Dim f = Start(who)
        ' The lower-case answer "s1" still gives a file named with the upper-case ID.
        Dim seen = Answer("s1")
        Raise(f.bnIndividual, "OnClick")
        Assert.Equal({"S1 Report " & DateString & ".xls"}, Reports())
        Dim data = Sheet("S1 Report " & DateString & ".xls", "Data")
        ' Data rows 2 and 3 are S1's two readings in log order, and row 4 is empty, so other IDs
        ' are left out.
        Assert.Equal({"S1", 1.6, 70.0, 27.3}, {Cell(data, 2, 1), Cell(data, 2, 2), Cell(data, 2, 3), Cell(data, 2, 4)})
        Assert.Equal({"S1", 72.0, #2/6/2026#.ToOADate()}, {Cell(data, 3, 1), Cell(data, 3, 3), Cell(data, 3, 8)})
        Assert.Null(Cell(data, 4, 1))
        Dim chart = Sheet("S1 Report " & DateString & ".xls", "ChartTable")
        Assert.Equal({#1/6/2026#.ToOADate(), #2/6/2026#.ToOADate(), 70.0, 72.0}, {Cell(chart, 1, 1), Cell(chart, 1, 2), Cell(chart, 2, 1), Cell(chart, 2, 2)})
        Dim rpt = Sheet("S1 Report " & DateString & ".xls", "Report")
        Assert.Equal({"Ann Tan", "ENG", "S1", 35.0}, {Cell(rpt, 1, 2), Cell(rpt, 2, 2), Cell(rpt, 3, 2), Cell(rpt, 4, 2)})
        ' Column 2 holds the latest reading and column 4 the first.
        Assert.Equal({"1.60m", "1.60m", "72.0kg", "70.0kg", "28.10", "27.30"}, {Cell(rpt, 6, 2), Cell(rpt, 6, 4), Cell(rpt, 7, 2), Cell(rpt, 7, 4), Cell(rpt, 8, 2), Cell(rpt, 8, 4)})
        Assert.Equal({"1.60m", "72.0kg", "28.10", "1.60m", "70.0kg", "27.30"}, {Cell(rpt, 10, 2), Cell(rpt, 11, 2), Cell(rpt, 12, 2), Cell(rpt, 10, 4), Cell(rpt, 11, 4), Cell(rpt, 12, 4)})
        ' The change figures are 72−70 = 2.0 kg and 28.1−27.3 = 0.80.
        Assert.Equal({status, range, target, "2.0kg", "0.80"}, {Cell(rpt, 14, 2), Cell(rpt, 15, 2), Cell(rpt, 16, 2), Cell(rpt, 17, 2), Cell(rpt, 18, 2)})
        Assert.Equal({"Report Generation", "Report Generated"}, seen)
        f.Close()
    End Sub

    <Fact>
    Public Sub ReportsWithAnEmptyAnswerCreateNoFile()
        Dim f = Start(True)
        ' One answerer serves both clicks; an empty ID or department ends each without a file.
        Answer("")
        Raise(f.bnIndividual, "OnClick")
        Raise(f.bnDept, "OnClick")
        Assert.Empty(Reports())
        f.Close()
    End Sub

    <Fact>
    Public Sub ReportsThatFailSayWhy()
        Dim f = Start(True)
        Dim template = IO.Path.Combine(Folder, "Templates", "Full Report.xls")
        IO.File.Move(template, template & ".x")
        Try
            ' With the template gone and S9 not in the data, five Report Generation dialogs are
            ' counted over the three clicks and no Report Generated.
            Dim seen = Answer("s9")
            Raise(f.bnIndividual, "OnClick")
            Raise(f.bnFull, "OnClick")
            Raise(f.bnDept, "OnClick")
            Assert.Equal(Enumerable.Repeat("Report Generation", 5), seen)
        Finally
            ' The template is restored before Close, even when an assertion fails, so later tests
            ' find it.
            IO.File.Move(template & ".x", template)
        End Try
        f.Close()
    End Sub

    <Theory>
    <InlineData(True, "BMI standard: WHO")>
    <InlineData(False, "BMI standard: Singapore")>
    Public Sub FullReportListsEveryoneOnceWithFirstAndLatestReadings(ByVal who As Boolean, ByVal standard As String)
        Dim f = Start(who)
        Dim seen = Answer("")
        Raise(f.bnFull, "OnClick")
        Assert.Equal({"Report " & DateString & ".xls"}, Reports())
        Dim recs = Sheet("Report " & DateString & ".xls", "Full Records")
        ' Reads rows 2 to 5, 13 columns each, joined with "|" so each row compares as one string;
        ' an empty cell adds nothing between the bars.
        Dim rows = Enumerable.Range(2, 4).Select(Function(r) String.Join("|", Enumerable.Range(1, 13).Select(Function(c) Cell(recs, r, c)))).ToArray()
        ' There is one row per ID in order of first reading: S2, S1, S3. S3 has no particulars, so
        ' its ID stands in for a name. Only S1 gets a change. S4 has particulars but no reading,
        ' so row 5 is blank.
        Assert.Equal({"Bob Ong|" & #1/5/2026#.ToOADate() & "|1.8|90|27.8|" & #1/5/2026#.ToOADate() & "|1.8|90|27.8|Overweight|59.9 - 81|-9.0|",
                      "Ann Tan|" & #1/6/2026#.ToOADate() & "|1.6|70|27.3|" & #2/6/2026#.ToOADate() & "|1.6|72|28.1|Overweight|47.4 - 64|-8.0|2.0",
                      "S3|" & #1/7/2026#.ToOADate() & "|1.5|40|17.8|" & #1/7/2026#.ToOADate() & "|1.5|40|17.8|Underweight|41.6 - 56.3|1.6|",
                      "||||||||||||"}, rows)
        Dim rpt = Sheet("Report " & DateString & ".xls", "Report")
        Assert.Equal({"Acme", Now.Date.ToOADate(), standard}, {Cell(rpt, 1, 2), Cell(rpt, 2, 2), Cell(rpt, 4, 1)})
        ' The means use each person's latest reading: (1.8+1.6+1.5)/3 = 1.63 m, (90+72+40)/3 =
        ' 67.3 kg and (27.8+28.1+17.8)/3 = 24.57.
        Assert.Equal({"1.80m", "1.50m", "1.63m", "90.0kg", "40.0kg", "67.3kg", "28.10", "17.80", "24.57", "2.00kg", "0.00kg"},
                     {Cell(rpt, 6, 2), Cell(rpt, 6, 4), Cell(rpt, 6, 6), Cell(rpt, 7, 2), Cell(rpt, 7, 4), Cell(rpt, 7, 6), Cell(rpt, 8, 2), Cell(rpt, 8, 4), Cell(rpt, 8, 6), Cell(rpt, 10, 2), Cell(rpt, 11, 2)})
        Assert.Equal({"Report Generated"}, seen)
        f.Close()
    End Sub

    <Fact>
    Public Sub DepartmentalReportListsOnlyThatDepartment()
        Dim f = Start(False)
        ' Lower-case "eng" picks the ENG department from the particulars and names the file "ENG
        ' Report".
        Dim seen = Answer("eng")
        Raise(f.bnDept, "OnClick")
        Assert.Equal({"ENG Report " & DateString & ".xls"}, Reports())
        Dim recs = Sheet("ENG Report " & DateString & ".xls", "Full Records")
        ' Only S2 and S1 are in ENG; row 4 is empty, so S5, with no department, and S4 of HR are
        ' not listed.
        Assert.Equal({"Bob Ong", 90.0, 90.0, Nothing, "Ann Tan", 70.0, 72.0, "2.0", Nothing}, {Cell(recs, 2, 1), Cell(recs, 2, 4), Cell(recs, 2, 8), Cell(recs, 2, 13), Cell(recs, 3, 1), Cell(recs, 3, 4), Cell(recs, 3, 8), Cell(recs, 3, 13), Cell(recs, 4, 1)})
        Dim rpt = Sheet("ENG Report " & DateString & ".xls", "Report")
        Assert.Equal({"Acme", "Department", "ENG", "BMI standard: Singapore"}, {Cell(rpt, 1, 2), Cell(rpt, 1, 4), Cell(rpt, 1, 5), Cell(rpt, 4, 1)})
        ' The means are over the two ENG members' latest readings: (1.8+1.6)/2 = 1.70 m and
        ' (90+72)/2 = 81.0 kg. Here the kg figures in rows 10 and 11 have one decimal, not two.
        Assert.Equal({"1.80m", "1.60m", "1.70m", "90.0kg", "72.0kg", "81.0kg", "28.10", "27.80", "2.0kg", "0.0kg"},
                     {Cell(rpt, 6, 2), Cell(rpt, 6, 4), Cell(rpt, 6, 6), Cell(rpt, 7, 2), Cell(rpt, 7, 4), Cell(rpt, 7, 6), Cell(rpt, 8, 2), Cell(rpt, 8, 4), Cell(rpt, 10, 2), Cell(rpt, 11, 2)})
        Assert.Equal({"Report Generation", "Report Generated"}, seen)
        f.Close()
    End Sub

End Class
