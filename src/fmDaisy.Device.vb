Partial Public Class fmDaisy
  Inherits System.Windows.Forms.Form

  ''' <summary>
  ''' The port is closed and Excel is quit here so that neither stays open after the form is gone.
  ''' </summary>
  Private Sub fmDaisy_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
    Try
      'Close Connections
      If sp1.IsOpen Then sp1.Close()

      'Close Excel
      objXls.DisplayAlerts = False
      objXls.Quit()
      ' Releases the interop reference after Quit so the Excel process can end.
      System.Runtime.InteropServices.Marshal.ReleaseComObject(objXls)

    Catch ex As Exception

    End Try
  End Sub

  Private Sub fmDaisy_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
    Try
      'Allow cross-threading
      Control.CheckForIllegalCrossThreadCalls = False

      'Populate Settings
      tbComPort.Text = CStr(My.Settings.PortName)
      tbOrganisation.Text = My.Settings.OrgName
      rdWHO.Checked = My.Settings.WHO
      rdSGP.Checked = Not My.Settings.WHO
      ' GetInfo and the report buttons read IsWHO to choose between the WHO and Singapore cut-offs
      ' and report templates.
      IsWHO = rdWHO.Checked

      'Check Port
      If My.Settings.PortName = 0 Then
        ' A saved port of 0 means no port has been chosen yet, so the settings tab is shown
        ' instead.
        tabConfig.Select()
      Else
        Call VerifyPort(My.Settings.PortName)
        If PortReady Then
          ' VerifyPort always leaves the port closed, so it is reopened here to receive readings.
          sp1.Open()
          pbDisconnect.Visible = False
        End If
      End If

      'Create Excel link
      objXls = CreateObject("Excel.Application")
    Catch ex As Exception

    End Try
  End Sub


  ''' <summary>
  ''' Opens the port, writes an empty line and waits one second for sp1_DataReceived, in scanning
  ''' mode, to see an acknowledgement. PortReady is set only when the device answers, and the port
  ''' is closed again either way. Callers clear PortReady first.
  ''' </summary>
  Private Sub VerifyPort(ByRef PortNum As Integer)
    IsScanning = True
    If sp1.IsOpen Then sp1.Close()
    ' For example, 3 gives "COM3".
    sp1.PortName = "COM" & PortNum.ToString
    Try
      sp1.Open()
    Catch ex As Exception
      MsgBox("Error opening " & sp1.PortName, MsgBoxStyle.Exclamation, "B1000-M")
      pbDisconnect.Visible = True
    End Try
    If sp1.IsOpen Then
      sp1.WriteLine("")
      ' The reply is handled on the serial port's own thread, because scanning mode skips
      ' BeginInvoke, so blnMachineFound can be set while this thread sleeps.
      System.Threading.Thread.Sleep(1000)
      If blnMachineFound Then
        ' Once IsScanning is cleared, later data goes to the reading path instead.
        IsScanning = False
        PortReady = True
      End If
      sp1.Close()
    Else
      MsgBox("B1000-M not found at " & sp1.PortName, MsgBoxStyle.Exclamation, "B1000-M")
      pbDisconnect.Visible = True
    End If
  End Sub

  ''' <summary>
  ''' Runs in two modes: in scanning mode it looks for the device's acknowledgement, and otherwise
  ''' it collects a framed record on the form's thread, parses it, logs it and displays it.
  ''' </summary>
  Private Sub sp1_DataReceived(ByVal sender As Object, ByVal e As System.IO.Ports.SerialDataReceivedEventArgs) Handles sp1.DataReceived
    Dim sngHt As Single
    Dim sngWt As Single
    Dim sngTarget As Single
    Dim sngBMI As Single
    Dim sngLowWt As Single
    Dim sngHighWt As Single
    Dim strID As String
    Dim strStatus As String
    Dim strRange As String
    Try
      'Handle device detection
      If IsScanning Then
        'Separate buffer to detect [ACK] functionality
        blnMachineFound = False 'Reset
        ' strBuffer builds up across events and is emptied only when an acknowledgement is found.
        strBuffer &= sp1.ReadExisting
        ' IndexOf > 0 needs the character after the first position, so a match at index 0 is not
        ' counted.
        If strBuffer.IndexOf(Chr(&H3)) > 0 Then
          If strBuffer.IndexOf(Chr(&H6)) > 0 Then
            strBuffer = String.Empty
            blnMachineFound = True
          End If
        End If
      Else
        'Handle the reading on the form's thread
        If InvokeRequired Then
          ' Re-raises this handler on the UI thread with the same arguments. On that call
          ' InvokeRequired is False.
          BeginInvoke(New System.IO.Ports.SerialDataReceivedEventHandler(AddressOf sp1_DataReceived), sender, e)
          Exit Sub
        End If
        'An earlier event may have read this event's data already
        If sp1.BytesToRead = 0 Then Exit Sub

        'Reset display
        'Clear Reading display; but keep target
        lbWt.Text = String.Empty
        lbHt.Text = String.Empty
        lbBMI.Text = String.Empty

        'Read data in chunks 
        strRecord &= sp1.ReadExisting

        'Show data in console
        Console.WriteLine(strRecord)

        ' The collected text is dropped once it passes 60 characters, so a record only counts if
        ' it fits within that length.
        If strRecord.Length > 60 Then strRecord = String.Empty

        'Start clean and accept
        'Chr(&H2) = start transporting
        'Chr(&H3) = close transmission
        If strRecord.StartsWith(Chr(&H2)) And strRecord.EndsWith(Chr(&H3)) Then

          'Prepare variables
          strID = String.Empty
          ' sngTarget is not reset here. It is a fresh local equal to 0, so a Normal or Low Risk
          ' reading shows "0 kg".
          strStatus = String.Empty
          strRange = String.Empty

          'Extract Info
          Call GetInfo(strRecord, strID, sngHt, sngWt, sngBMI, sngLowWt, sngHighWt, strStatus, strRange, sngTarget)

          'Update Excel link
          Call UpdateExcel(strID, sngHt, sngWt, sngBMI, strStatus, sngTarget, strRange)

          'Display data
          lbID.Text = strID
          lbWt.Text = sngWt.ToString & " kg"
          lbHt.Text = sngHt.ToString & " m"
          lbBMI.Text = sngBMI.ToString & " kg/m²"
          lbTarget.Text = sngTarget.ToString & " kg"
          lbRange.Text = strRange
          lbStatus.Text = strStatus

          'Clear Data
          strRecord = String.Empty

        End If
      End If
    Catch ex As Exception
      MsgBox(ex.ToString)
    End Try
  End Sub

  ''' <summary>
  ''' Splits the record on tabs: field 0 from its seventh character is the ID, field 2 is the
  ''' weight, field 3 the height, and field 4 the BMI with its last character removed. Any exception
  ''' is caught, so outputs keep whatever was set before it.
  ''' </summary>
  Private Sub GetInfo(ByVal strRecord As String, ByRef strID As String, ByRef sngHt As Single, ByRef sngWt As Single, ByRef sngBMI As Single, ByRef LowWt As Single, ByRef HighWt As Single, ByRef strStatus As String, ByRef strRange As String, ByRef sngTarget As Single)
    Dim arr() As String
    Try
      'Get ID
      arr = strRecord.Split(CChar(vbTab))
      strID = arr(0).Substring(6)

      'Get Ht
      sngHt = Single.Parse(arr(3))

      'Get Wt
      sngWt = Single.Parse(arr(2))

      'get BMI
      sngBMI = Single.Parse(arr(4).Substring(0, arr(4).Length - 1)) 'Remove the "." at the end

      'Target: WHO
      If IsWHO Then
        ' The healthy range is BMI × height², rounded to one decimal. For example, 1.60 m gives
        ' 18.5 × 2.56 = 47.4 and 25 × 2.56 = 64.0.
        LowWt = CSng(FormatNumber(18.5 * sngHt * sngHt, 1))
        HighWt = CSng(FormatNumber(25.0F * sngHt * sngHt, 1))
        strRange = LowWt.ToString & " kg - " & HighWt.ToString & " kg"
        ' The first band that matches wins, so 24.99 is Normal and 25.0 is Overweight.
        Select Case sngBMI
          Case Is < 18.5
            strStatus = "Underweight"
            ' The target is the kilograms to the nearest bound. For example, at 1.60 m and 45 kg
            ' it is 47.4 − 45 = 2.4, and at 70 kg it is 64.0 − 70 = −6.0.
            sngTarget = CSng(FormatNumber(LowWt - sngWt, 1))
          Case Is < 25.0
            strStatus = "Normal"
          Case Is < 30.0
            strStatus = "Overweight"
            sngTarget = CSng(FormatNumber(HighWt - sngWt, 1))
          Case Is >= 30.0
            strStatus = "Obese"
            sngTarget = CSng(FormatNumber(HighWt - sngWt, 1))
        End Select
      Else
        'Target: Singapore
        LowWt = CSng(FormatNumber(18.5 * sngHt * sngHt, 1))
        HighWt = CSng(FormatNumber(23.0F * sngHt * sngHt, 1))
        ' FormatNumber keeps one decimal here, so 64 shows as "64.0", while the WHO branch's
        ' ToString shows "64".
        strRange = FormatNumber(LowWt, 1) & " kg - " & FormatNumber(HighWt, 1) & " kg"
        Select Case sngBMI
          Case Is < 18.5
            strStatus = "Risk of Nutritional Deficiency"
            sngTarget = CSng(FormatNumber(LowWt - sngWt, 1))
          Case Is < 23.0
            strStatus = "Low Risk"
          Case Is < 27.5
            strStatus = "Moderate Risk"
            sngTarget = CSng(FormatNumber(HighWt - sngWt, 1))
          Case Is >= 27.5
            strStatus = "High Risk"
            sngTarget = CSng(FormatNumber(HighWt - sngWt, 1))
        End Select
      End If

    Catch ex As Exception

    End Try
  End Sub

  ''' <summary>
  ''' Reacts only to the settings tab. It closes the port so it can be probed, and reloads the saved
  ''' values, which discards unsaved edits.
  ''' </summary>
  Private Sub tabConfig_Enter(ByVal sender As Object, ByVal e As System.EventArgs) Handles tabCtrl.Selected
    If tabCtrl.SelectedTab IsNot tabConfig Then Exit Sub
    Try
      If sp1.IsOpen Then sp1.Close()
      tbComPort.Text = CStr(My.Settings.PortName)
      tbOrganisation.Text = My.Settings.OrgName
      rdWHO.Checked = My.Settings.WHO
      rdSGP.Checked = Not My.Settings.WHO
    Catch ex As Exception

    End Try
  End Sub

  ''' <summary>
  ''' The organisation and WHO choice are saved in every case, but the port only when the probe
  ''' succeeds. Val turns non-numeric text into 0.
  ''' </summary>
  Private Sub bnSave_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles bnSave.Click
    My.Settings.OrgName = tbOrganisation.Text
    My.Settings.WHO = rdWHO.Checked
    IsWHO = rdWHO.Checked 'update as it is not visited automatically
    PortReady = False
    Call VerifyPort(Val(tbComPort.Text))
    If PortReady Then
      My.Settings.PortName = Val(tbComPort.Text)
      tabCtrl.SelectTab(tabMeasurement)
      sp1.Open()
      pbDisconnect.Visible = False
    End If
    My.Settings.Save()
    ' The measurement tab is selected even when the probe failed.
    tabCtrl.SelectTab(tabMeasurement)
  End Sub

  ''' <summary>
  ''' Probes each COM port in the order GetPortNames gives them and stops at the first that answers.
  ''' Each failure shows its message boxes. Only the text box is filled, and Save stores it.
  ''' </summary>
  Private Sub bnDetect_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles bnDetect.Click
    Dim intPort As Integer
    For Each strPort As String In System.IO.Ports.SerialPort.GetPortNames()
      ' Names that are not "COM" followed by a number are skipped.
      If strPort.StartsWith("COM") AndAlso Integer.TryParse(strPort.Substring(3), intPort) Then
        PortReady = False
        Call VerifyPort(intPort)
        If PortReady Then
          tbComPort.Text = intPort.ToString
          Exit For
        End If
      End If
    Next
  End Sub

End Class
