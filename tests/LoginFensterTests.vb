Imports System.Reflection
Imports System.Windows.Forms
Imports TelviMex
Imports Xunit

<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

Public Class LoginFensterTests

    <Fact>
    Public Sub StartMachtDasLoginFensterMitSymbol()
        Dim app As New Global.TelviMex.My.MyApplication()
        ' OnCreateMainForm is not public, so the test calls it through reflection. The form is
        ' then read back as the default instance from My.MyProject.Forms.
        GetType(Global.TelviMex.My.MyApplication).GetMethod("OnCreateMainForm", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(app, Nothing)
        Dim login As RaldatixMail = Global.TelviMex.My.MyProject.Forms.RaldatixMail
        Assert.Equal("Raldatix Mail 1.0", login.Text)
        ' A width of 16 shows that raldatixIcon has an icon loaded.
        Assert.Equal(16, login.raldatixIcon.Icon.Width)
        login.Dispose()
    End Sub

    <Fact>
    Public Sub LeeresFeldWirdRotUndNurDas()
        Dim login As New RaldatixMail()
        login.Show()
        ' Both fields are empty, yet one click may mark only usr red, so the check stops at the
        ' first empty field.
        login.Button1.PerformClick()
        Assert.Equal(Drawing.Color.Red, login.usr.BackColor)
        Assert.NotEqual(Drawing.Color.Red, login.pwd.BackColor)

        login.usr.Text = "kunde@mailanbieter.example"
        ' usr is reset by hand, so the second click must leave a filled field's colour alone and
        ' mark pwd next.
        login.usr.BackColor = Drawing.Color.White
        login.Button1.PerformClick()
        Assert.Equal(Drawing.Color.White, login.usr.BackColor)
        Assert.Equal(Drawing.Color.Red, login.pwd.BackColor)
        login.Dispose()
    End Sub

    <Fact>
    Public Sub LinksklickAufsSymbolZeigtUndVerstecktDasHauptfenster()
        Dim login As New RaldatixMail()
        ' The handler is private, so it is fetched by name and invoked directly instead of through
        ' a real click on the icon.
        Dim klick As MethodInfo = GetType(RaldatixMail).GetMethod("gogliIcon_MouseClick", BindingFlags.NonPublic Or BindingFlags.Instance)
        Dim links As New MouseEventArgs(MouseButtons.Left, 1, 0, 0, 0)
        Dim rechts As New MouseEventArgs(MouseButtons.Right, 1, 0, 0, 0)
        Dim haupt As hauptFrm = Global.TelviMex.My.MyProject.Forms.hauptFrm

        ' Left clicks toggle hauptFrm between shown and hidden, starting from a hidden default
        ' instance. The right clicks between them must leave it as it is.
        klick.Invoke(login, {login.raldatixIcon, links})
        Assert.True(haupt.Visible)
        klick.Invoke(login, {login.raldatixIcon, rechts})
        Assert.True(haupt.Visible)
        klick.Invoke(login, {login.raldatixIcon, links})
        Assert.False(haupt.Visible)
        klick.Invoke(login, {login.raldatixIcon, rechts})
        Assert.False(haupt.Visible)
        login.Dispose()
    End Sub
End Class
