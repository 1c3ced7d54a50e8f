''' <summary>
''' Runs the application, closes its first window once idle and counts settings saves: one by
''' default, none once saving on exit is off.
''' </summary>
Public Class SaveOnExitTests

    Private Shared Function RunAndCountSaves() As Integer
        Dim saves = 0
        Dim saving As System.Configuration.SettingsSavingEventHandler = Sub(s, e) saves += 1
        ' Closing the first form ends the message loop, so Main returns instead of blocking the
        ' test.
        Dim idle As EventHandler = Sub(s, e) Application.OpenForms(0).Close()
        AddHandler Global.My.Settings.SettingsSaving, saving
        AddHandler Application.Idle, idle
        Global.My.MyApplication.Main({})
        ' Removing both handlers keeps a later run from firing this run's handlers.
        RemoveHandler Application.Idle, idle
        RemoveHandler Global.My.Settings.SettingsSaving, saving
        Return saves
    End Function

    <Fact>
    Public Sub ClosingTheMainWindowSavesSettingsUnlessTurnedOff()
        Assert.Equal(1, RunAndCountSaves())
        Global.My.Application.SaveMySettingsOnExit = False
        Assert.Equal(0, RunAndCountSaves())
    End Sub
End Class
