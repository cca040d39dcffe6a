Imports NPOI.SS.UserModel

Public Class ReadingTests

    ''' <summary>
    ''' Builds one device record between STX and ETX: "ID No" and the ID, then tab-separated fields,
    ''' with a dot after the BMI and a last tab before ETX.
    ''' </summary>
    Private Shared Function Record(ByVal id As String, ByVal wt As String, ByVal ht As String, ByVal bmi As String) As String
        Return Chr(2) & "ID No" & id & vbTab & "1" & vbTab & wt & vbTab & ht & vbTab & bmi & "." & vbTab & Chr(3)
    End Function

    ''' <summary>
    ''' Polls every 50 ms for up to five seconds, running Application.DoEvents so work the form
    ''' posts to its own thread can run; on timeout it returns quietly and the assertions after it
    ''' report the failure.
    ''' </summary>
    Private Shared Sub WaitFor(ByVal done As Func(Of Boolean))
        Dim until = Now.AddSeconds(5)
        Do Until done() OrElse Now > until
            Application.DoEvents()
            Threading.Thread.Sleep(50)
        Loop
    End Sub

    Private Shared Function Start(ByVal port As Integer, ByVal who As Boolean) As Daisy.fmDaisy
        Daisy.My.Settings.PortName = port
        Daisy.My.Settings.WHO = who
        Return StartForm()
    End Function

    <Fact>
    Public Sub StartOpensSavedPortAndAReadingIsShownAndLogged()
        ' The Device writes the port file COM7 before the form starts, so the saved port 7 can be
        ' opened at start-up.
        Using dev As New Device(7)
            Dim f = Start(7, True)
            Assert.True(f.sp1.IsOpen)
            Assert.False(f.pbDisconnect.Visible)
            Dim rows = Sheet("Full.xls", "All").LastRowNum
            Dim onFormThread As Boolean
            ' Records whether the status label changed on the form's own thread, which shows the
            ' serial data reaches the UI by marshalling.
            AddHandler f.lbStatus.TextChanged, Sub() onFormThread = Not f.lbStatus.InvokeRequired
            dev.Send(Record("S9", "70.0", "1.60", "27.3"))
            WaitFor(Function() f.lbStatus.Text <> "")
            Assert.True(onFormThread)
            ' At 1.60 m (1.6² = 2.56) the range is 18.5×2.56 = 47.4 to 25×2.56 = 64 kg, and the
            ' target -6 kg is 64 minus 70.
            Assert.Equal({"S9", "70 kg", "1.6 m", "27.3 kg/m²", "47.4 kg - 64 kg", "-6 kg", "Overweight"}, {f.lbID.Text, f.lbWt.Text, f.lbHt.Text, f.lbBMI.Text, f.lbRange.Text, f.lbTarget.Text, f.lbStatus.Text})
            Dim all = Sheet("Full.xls", "All")
            Assert.Equal(rows + 1, all.LastRowNum)
            Dim row = all.GetRow(all.LastRowNum)
            ' Columns 0, 4 and 5 hold text; the others are numbers, rounded to two places before
            ' they are compared.
            Assert.Equal({"S9", "1.6", "70", "27.3", "Overweight", "47.4 - 64", "-6"}, Enumerable.Range(0, 7).Select(Function(c) If(c = 0 OrElse c = 4 OrElse c = 5, row.GetCell(c).StringCellValue, Math.Round(row.GetCell(c).NumericCellValue, 2).ToString())).ToArray())
            Assert.Equal(Now.Date, row.GetCell(7).DateCellValue)
            Assert.True(DateUtil.IsCellDateFormatted(row.GetCell(8)))
            f.Close()
            Assert.False(f.sp1.IsOpen)
        End Using
    End Sub

    <Fact>
    Public Sub AReadingThatCannotBeLoggedSaysSo()
        ' With Full.xls moved away the reading can't be logged; the test expects one B1000-M
        ' message box and the reading still shown, and the Finally puts the file back even if an
        ' assertion fails.
        Dim full = IO.Path.Combine(Folder, "Full.xls")
        IO.File.Move(full, full & ".x")
        Try
            Using dev As New Device(7)
                Dim f = Start(7, True)
                Dim seen = Answer("")
                dev.Send(Record("S9", "70.0", "1.60", "27.3"))
                WaitFor(Function() f.lbStatus.Text <> "")
                Assert.Equal({"B1000-M"}, seen)
                Assert.Equal("Overweight", f.lbStatus.Text)
                f.Close()
            End Using
        Finally
            IO.File.Move(full & ".x", full)
        End Try
    End Sub

    <Fact>
    Public Sub SingaporeUnderweightReadingInTwoChunks()
        Using dev As New Device(7)
            Dim f = Start(7, False)
            Dim r = Record("S8", "45.0", "1.60", "17.6")
            ' The first ten characters are STX, "ID No", "S8", a tab and "1"; the pauses let the
            ' two halves arrive as separate reads that must be joined before parsing.
            dev.Send(r.Substring(0, 10))
            Threading.Thread.Sleep(200)
            dev.Send(r.Substring(10))
            Threading.Thread.Sleep(200)
            WaitFor(Function() f.lbStatus.Text <> "")
            ' The Singapore range tops out at 23×2.56 = 58.9 kg, and the target 2.4 kg is 47.4
            ' minus 45.
            Assert.Equal({"S8", "17.6 kg/m²", "47.4 kg - 58.9 kg", "2.4 kg", "Risk of Nutritional Deficiency"}, {f.lbID.Text, f.lbBMI.Text, f.lbRange.Text, f.lbTarget.Text, f.lbStatus.Text})
            f.Close()
        End Using
    End Sub

    <Fact>
    Public Sub SaveKeepsThePortOnlyWhereTheDeviceAnswers()
        Using dev As New Device(7)
            ' The form starts on port 0, for which this test creates no port file, so only Save
            ' can open port 7.
            Dim f = Start(0, True)
            f.tabCtrl.SelectedIndex = 1
            f.tbOrganisation.Text = "Acme"
            f.rdSGP.Checked = True
            f.tbComPort.Text = "7"
            Raise(f.bnSave, "OnClick")
            Assert.Equal({7, "Acme", False}, {Daisy.My.Settings.PortName, Daisy.My.Settings.OrgName, Daisy.My.Settings.WHO})
            Assert.True(f.sp1.IsOpen)
            Assert.False(f.pbDisconnect.Visible)
            Assert.Equal(0, f.tabCtrl.SelectedIndex)
            ' From here each dialog is answered and counted: saving port 9, which has no port
            ' file, and then an empty port give four B1000-M boxes in all, and the saved port
            ' stays 7.
            Dim seen = Answer("")
            f.tbComPort.Text = "9"
            Raise(f.bnSave, "OnClick")
            Assert.Equal(7, Daisy.My.Settings.PortName)
            Assert.True(f.pbDisconnect.Visible)
            f.tbComPort.Text = ""
            Raise(f.bnSave, "OnClick")
            Assert.Equal(7, Daisy.My.Settings.PortName)
            Assert.Equal(Enumerable.Repeat("B1000-M", 4), seen)
            f.Close()
        End Using
    End Sub

    <Fact>
    Public Sub AutoScanFindsThePortWhereTheDeviceAnswers()
        ' COM5's port file names port 1, where no Device is started, so the scan has to pass over
        ' it and settle on 6.
        IO.File.WriteAllText(IO.Path.Combine(Folder, "COM5"), "1")
        Try
            Using dev As New Device(6)
                Dim f = Start(0, True)
                Answer("")
                Raise(f.bnDetect, "OnClick")
                Assert.Equal("6", f.tbComPort.Text)
                f.Close()
            End Using
        Finally
            IO.File.Delete(IO.Path.Combine(Folder, "COM5"))
        End Try
    End Sub

    ''' <summary>
    ''' At 1.60 m the target is the distance to the nearer end of the range: 47.4−47.0 = 0.4 below
    ''' it, 64−76.8 = −12.8 or 58.9−70.4 = −11.5 above it, and 0 on a boundary weight.
    ''' </summary>
    <Theory>
    <InlineData(True, "47.0", "18.4", "Underweight", 0.4F)>
    <InlineData(True, "47.4", "18.5", "Normal", 0F)>
    <InlineData(True, "64.0", "25.0", "Overweight", 0F)>
    <InlineData(True, "76.8", "30.0", "Obese", -12.8F)>
    <InlineData(False, "50.0", "19.5", "Low Risk", 0F)>
    <InlineData(False, "58.9", "23.0", "Moderate Risk", 0F)>
    <InlineData(False, "70.4", "27.5", "High Risk", -11.5F)>
    Public Sub StatusAndTargetFollowTheStandardsCutOffs(ByVal who As Boolean, ByVal wt As String, ByVal bmi As String, ByVal status As String, ByVal target As Single)
        Dim f = Start(0, who)
        Dim args = New Object() {Record("S7", wt, "1.60", bmi), "", 0F, 0F, 0F, 0F, 0F, "", "", 0F}
        ' GetInfo is private and returns its results ByRef; Invoke copies them back into args,
        ' where index 7 is the status, 8 the range and 9 the target.
        GetType(Daisy.fmDaisy).GetMethod("GetInfo", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(f, args)
        Assert.Equal({status, target, If(who, "47.4 kg - 64 kg", "47.4 kg - 58.9 kg")}, {args(7), args(9), args(8)})
        f.Close()
    End Sub

End Class
