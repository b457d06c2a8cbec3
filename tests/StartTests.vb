''' <summary>
''' Starts the application with My.Application.Run, and an Application.Idle handler closes the
''' window once exactly one visible form is open. The test then checks that the window appeared and
''' that SettingsSaving fired once after it was shown. Saves before the window appears are not
''' counted. The handler is removed in Finally so it does not stay attached if Run throws.
''' </summary>
Public Class StartTests
    <Fact>
    Public Sub RunOpensTheMainWindowAndClosingItSavesTheSettingsOnce()
        Dim shown As Boolean
        Dim saves As Integer
        AddHandler Global.My.Settings.SettingsSaving, Sub() If shown Then saves += 1
        Dim closeWhenShown As EventHandler =
            Sub()
                If Application.OpenForms.Count = 1 AndAlso Application.OpenForms(0).Visible Then
                    shown = True
                    Application.OpenForms(0).Close()
                End If
            End Sub
        AddHandler Application.Idle, closeWhenShown
        Try
            Global.My.Application.Run(New String() {})
        Finally
            RemoveHandler Application.Idle, closeWhenShown
        End Try
        Assert.True(shown)
        Assert.Equal(1, saves)
    End Sub
End Class
