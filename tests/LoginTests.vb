<Collection("site")>
Public Class LoginTests

    <Fact>
    Public Sub L1_WrongPasswordIsRefusedAndARightOneLandsOnTheApprovalPage()
        Dim b As New Browser()
        b.Login("OFF01", "wrong")
        Assert.EndsWith("Login.aspx", b.Url)
        Assert.Contains("Invalid biocode or password.", b.Html)
        ' No session was set: the approval page sends the user back to log in.
        b.Get("eLeaveApproval.aspx")
        Assert.Contains("Login.aspx", b.Url)

        b.Login("OFF01", "pass123")
        Assert.Contains("eLeaveApproval.aspx", b.Url)
    End Sub

End Class
