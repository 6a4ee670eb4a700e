''' <summary>The login screen (jobs 5-12), started as the program starts it (Module1.NewMain).</summary>
Public Class LoginTests

    ''' <summary>
    ''' Starts the program and signs in on its login form; then the handler sees every other
    ''' window and box that opens. The login form is closed when the sign-in returns.
    ''' </summary>
    Public Shared Function SignIn(bl As IBusinessLogic, user As String, password As String, Optional handler As Action(Of Form) = Nothing) As List(Of String)
        modSettings.SaveSettingDB("Trends", "Settings", "School_ID", "001")
        Return RunUi(Sub() Module1.NewMain(bl),
                     Sub(f)
                         Dim logOn = TryCast(f, LogOnFrm)
                         If logOn Is Nothing Then
                             handler?.Invoke(f)
                             Exit Sub
                         End If
                         logOn.txtC1Username.Text = user
                         logOn.txtC1Password.Text = password
                         logOn.btnC1Login.PerformClick()
                         logOn.Close()
                     End Sub)
    End Function

    <Fact>
    Public Sub SignInOpensTheMenuBar()
        Dim bl = FreshCatalog(ExampleData())
        Dim barShown = False
        Dim statusRows As Object = Nothing
        SignIn(bl, "demo", "demo", Sub(f)
                                       If TypeOf f Is MainMenuFrm Then
                                           barShown = True
                                           statusRows = Scalar(bl, "SELECT COUNT(*) FROM User_Status")
                                           f.Close()
                                       End If
                                   End Sub)
        Assert.True(barShown)
        Assert.Equal(1, CInt(statusRows))
        Assert.Equal(0, CInt(Scalar(bl, "SELECT COUNT(*) FROM User_Status")))
    End Sub

    <Fact>
    Public Sub WrongPasswordCountsABadAttempt()
        Dim bl = FreshCatalog(ExampleData())
        Dim shown = SignIn(bl, "demo", "wrong")
        Assert.Contains(shown, Function(t) t.Contains("Incorrect Password"))
        Assert.Equal(1, CInt(Scalar(bl, "SELECT Pass_UserBadLoginAttempts FROM passwrds WHERE Pass_Name = 'demo'")))
    End Sub
End Class
