''' <summary>
''' Loads LClientManager.DEF from the program folder, requires frmLogin to return OK when a login
''' password is set, then shows the property dialog on those settings.
''' </summary>
Module modMain
  Public Sub Main()
    Dim _ClientSettings As New ClientManagerSettings(System.Windows.Forms.Application.StartupPath & "\LClientManager.DEF")

    If _ClientSettings.LoginPwd <> String.Empty Then
      Dim loginDlg As New Gui.frmLogin
      loginDlg.LoginPwd = _ClientSettings.LoginPwd
      If loginDlg.ShowDialog() <> DialogResult.OK Then
        Exit Sub
      End If
    End If

    Dim frmOption As New Gui.frmProperty(_ClientSettings)
    frmOption.ShowDialog()
  End Sub
End Module
