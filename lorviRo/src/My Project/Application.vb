Namespace My

    ' lorviRo starts with frmSetting as its main form.
    Partial Friend Class MyApplication

        Public Sub New()
            MyBase.New(ApplicationServices.AuthenticationMode.Windows)
            ' Each launch runs as its own instance; a second launch does not hand off to an
            ' already running one.
            Me.IsSingleInstance = False
            Me.EnableVisualStyles = True
            ' Changes to My.Settings are not saved automatically when the application exits.
            Me.SaveMySettingsOnExit = False
            ' The application ends when frmSetting closes, even if other forms are still open.
            Me.ShutDownStyle = ApplicationServices.ShutdownMode.AfterMainFormCloses
        End Sub

        Protected Overrides Sub OnCreateMainForm()
            Me.MainForm = Global.lorviRo.frmSetting
        End Sub

    End Class

End Namespace
