''' <summary>
''' Checks that key 17 (Shift+F5) opens the settings screen only when the password dialog gets the
''' super password 1234; wrong or empty passwords show the wrong-password message.
''' </summary>
Public Class SettingsTests
    <Fact>
    Public Sub Shift_F5_opens_the_settings_screen_for_the_super_password_only()
        WriteSettings(TestSettings())
        RunProgram(Sub(screen)
                       PassWord = "1234"
                       screen.CntFP.cntFkey_Down_Chk(17)
                       PassWord = "4321"
                       screen.CntFP.cntFkey_Down_Chk(17)
                       PassWord = ""
                       screen.CntFP.cntFkey_Down_Chk(17)
                   End Sub)
        Assert.Equal({"会計売上詳細表　設定/1,3,12"}, SettingsScreens)
        Assert.Equal({"パスワードが違います。処理を終了します。", "パスワードが違います。処理を終了します。"}, Messages)
    End Sub
End Class
