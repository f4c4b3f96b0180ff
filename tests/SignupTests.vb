<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' The handlers' jobs, run through the program as Sub Main builds it, against the sign-up server's
''' stand-in from stubs/, which starts here on a free port that SERVER_URL points at.
''' </summary>
Public Class SignupTests

    Shared Sub New()
        Dim svobodny As New TcpListener(IPAddress.Loopback, 0)
        svobodny.Start()
        Dim port = CType(svobodny.LocalEndpoint, IPEndPoint).Port
        svobodny.Stop()
        Environment.SetEnvironmentVariable("SERVER_URL", "http://127.0.0.1:" & port)
        Call New Threading.Thread(Sub() SignupServer.Serve(port)) With {.IsBackground = True}.Start()
        Do Until New TcpClient().ConnectAsync("127.0.0.1", port).ContinueWith(Function(t) Not t.IsFaulted).Result
            Threading.Thread.Sleep(50)
        Loop
    End Sub

    Public Sub New()
        ' The program that ClosingTheMainWindowEndsTheProgram ends leaves isCLOSING set.
        proj.isCLOSING = False
        Postroit()
    End Sub

    <Fact>
    Public Sub RegisterButtonShowsThePictureAndKeepsTheFields()
        Register("ivan")
        Assert.True(Окно20Окно20.Visible)
        Assert.Equal(120, RunProj.GetObjFromUniqName("Окно2.Рисунок1").Props.Image.Width)
        Dim polya = HttpUtility.ParseQueryString(Memory("ПамятьАргументы"))
        Assert.Equal({"nickname=ivan", "email=ivan@example.org", "password=" & Parol, "password_confirm=" & Parol, "userq=Девичья фамилия матери?", "userq1=Девичья фамилия матери?", "answer1=Petrova", "qa1=custom"}, polya.AllKeys.Take(8).Select(Function(k) k & "=" & polya(k)))
        Dim icq_ln = polya("icq_ln")
        Assert.Equal(SignupServer.Checks(Gnm())(0), icq_ln)
        Assert.EndsWith("&icq_ln=" & icq_ln & "&gnm=" & Gnm() & "&", Memory("ПамятьАргументы"))
    End Sub

    <Fact>
    Public Sub TheTypedWordSignsUpAndEachSignUpGetsTheNextNumber()
        For Each raz In {1, 2}
            Register("ivan")
            Окно20Текст10.Text = SignupServer.Checks(Gnm())(1)
            ClosingTheMessage(Sub() Окно20Кнопка10.PerformClick())
            Assert.False(Окно20Окно20.Visible)
            Assert.Equal(CStr(SignupServer.Nomer), Memory("ПамятьПеременная"))
        Next
    End Sub

    <Fact>
    Public Sub EnterInTheWordBoxSignsUpAndOtherKeysDoNot()
        Register("ivan")
        Окно20Текст10.Text = SignupServer.Checks(Gnm())(1)
        Dim args = Memory("ПамятьАргументы")
        Raise(Окно20Текст10, "KeyDown", New KeyEventArgs(Keys.A))
        Assert.Equal(args, Memory("ПамятьАргументы"))
        ClosingTheMessage(Sub() Raise(Окно20Текст10, "KeyDown", New KeyEventArgs(Keys.Enter)))
        Assert.Equal(CStr(SignupServer.Nomer), Memory("ПамятьПеременная"))
    End Sub

    <Fact>
    Public Sub AWrongWordOrAnEmptyNicknameShowsTheServersFault()
        Register("ivan")
        Окно20Текст10.Text = "2+2"
        ClosingTheMessage(Sub() Окно20Кнопка10.PerformClick())
        Assert.Equal("2+2", HttpUtility.ParseQueryString(Memory("ПамятьАргументы"))("word"))
        Assert.Equal("The word in the picture is wrong.", Memory("ПамятьПеременная"))
        Register("")
        Окно20Текст10.Text = SignupServer.Checks(Gnm())(1)
        ClosingTheMessage(Sub() Окно20Кнопка10.PerformClick())
        Assert.Equal("Please choose a nickname.", Memory("ПамятьПеременная"))
    End Sub

    <Fact>
    Public Sub TextBoxesSwallowOnlyTypedCharactersOutsideTheirAllowedOnes()
        Dim swallowed = Function(c As Char)
                            Dim e As New KeyPressEventArgs(c)
                            Raise(Окно10ТекстНик0, "KeyPress", e)
                            Return e.Handled
                        End Function
        Assert.False(swallowed("x"c))
        Окно10ТекстНик0.Allowchars = "abc"
        Assert.True(swallowed("x"c))
        Assert.False(swallowed("a"c))
        Assert.False(swallowed(ChrW(8)))
    End Sub

    <Fact>
    Public Sub ClosingTheWordWindowHidesItAndCancelCloseKeepsAWindowOpen()
        Окно20Окно20.Show()
        Окно20Окно20.Close()
        Assert.False(Окно20Окно20.Visible)
        Assert.False(Окно20Окно20.IsDisposed)
        Окно10Окно10.CancelClose = "да"
        Окно10Окно10.Show()
        Окно10Окно10.Close()
        Assert.True(Окно10Окно10.Visible)
    End Sub

    <Fact>
    Public Sub ClosingTheMainWindowEndsTheProgram()
        Dim program As New Threading.Thread(AddressOf MainClosingTheMainWindow)
        program.Start()
        Assert.True(program.Join(10000))
    End Sub

    Private Const Parol = "se&c=r +t"

    Private Sub Register(nik As String)
        Окно10ТекстНик0.Text = nik
        Окно10ТекстПочта0.Text = "ivan@example.org"
        Окно10ТекстПароль0.Text = Parol
        Окно10ТекстОтвет0.Text = "Petrova"
        Окно10Окно10.Show()
        Окно10КнопкаРегистрация0.PerformClick()
    End Sub

    Private Function Memory(imya As String) As String
        Return RunProj.GetObjFromUniqName("Окно1." & imya).Props.Value
    End Function

    Private Function Gnm() As String
        Return Split(Split(Memory("ПамятьАргументы"), "&gnm=")(1), "&")(0)
    End Function

    ''' <summary>
    ''' Runs the action and closes the message box that it shows.
    ''' </summary>
    Private Sub ClosingTheMessage(action As Action)
        Using closer As New Timer With {.Interval = 200}
            AddHandler closer.Tick, Sub() Application.OpenForms.Cast(Of Form).Where(Function(f) Not TypeOf f Is runF).ToList().ForEach(Sub(f) f.Close())
            closer.Start()
            action()
        End Using
    End Sub

    Private Sub MainClosingTheMainWindow()
        Using closer As New Timer With {.Interval = 300}
            AddHandler closer.Tick, Sub() Окно10Окно10.Close()
            closer.Start()
            Start.Main()
        End Using
    End Sub

    Private Sub Raise(c As Control, sobytie As String, e As EventArgs)
        GetType(Control).GetMethod("On" & sobytie, BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(c, {e})
    End Sub

End Class
