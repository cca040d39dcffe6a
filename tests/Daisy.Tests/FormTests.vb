''' <summary>
''' Checks the main form's behaviour with no device attached. Start-up must fill the Configuration
''' tab from the saved settings, and switching back to that tab must discard unsaved edits. Cancel
''' must return to the Measurement tab. Hiding must swap the window for a tray icon whose menu
''' brings the window back.
''' </summary>
Public Class FormTests

    <Fact>
    Public Sub StartLoadsSettingsAndConfigTabRestoresThem()
        ' The settings are written before StartForm because the form reads them while starting,
        ' and WHO False is expected to check rdSGP.
        Daisy.My.Settings.PortName = 0
        Daisy.My.Settings.OrgName = "Acme"
        Daisy.My.Settings.WHO = False
        Dim f = StartForm()
        Assert.Equal(New String() {"Measurement", "Configuration", "Reports"}, f.tabCtrl.TabPages.Cast(Of TabPage).Select(Function(t) t.Text).ToArray())
        Assert.Equal("Acme", f.tbOrganisation.Text)
        Assert.Equal("0", f.tbComPort.Text)
        Assert.True(f.rdSGP.Checked)
        f.tbOrganisation.Text = "Other"
        f.rdWHO.Checked = True
        ' Selecting the Configuration tab reloads the saved settings, so the edits made just above
        ' must be gone.
        f.tabCtrl.SelectedIndex = 1
        Assert.Equal("Acme", f.tbOrganisation.Text)
        Assert.True(f.rdSGP.Checked)
        f.Close()
    End Sub

    <Fact>
    Public Sub CancelReturnsToMeasurement()
        Dim f = StartForm()
        f.tabCtrl.SelectedIndex = 1
        Raise(f.bnCancel, "OnClick")
        Assert.Equal(0, f.tabCtrl.SelectedIndex)
        f.Close()
    End Sub

    <Fact>
    Public Sub HideToTrayAndRestore()
        Dim f = StartForm()
        Raise(f.bnHide, "OnClick")
        Assert.False(f.Visible)
        Assert.True(f.icoDaisy.Visible)
        Assert.Equal(New String() {"Restore", "Exit"}, f.icoDaisy.ContextMenu.MenuItems.Cast(Of MenuItem).Select(Function(m) m.Text).ToArray())
        f.menuItem2.PerformClick()
        Assert.True(f.Visible)
        Assert.False(f.icoDaisy.Visible)
        f.Close()
    End Sub

End Class
