' The run-time library that the handlers of CodeAlg call, written from those callers: only the
' members that they use. The handlers reach most objects late-bound through Props, which is the
' object itself, so a control's own members (Text, Focus, Image, Show ...) serve as they are.
Namespace fmEXEinside

    ''' <summary>
    ''' A window. MainForm Да ends the program when it closes; CancelClose Да keeps it open.
    ''' </summary>
    Public Class runF
        Inherits Form
        Public MainForm As String = "Нет"
        Public CancelClose As String = "Нет"
        Public ReadOnly Property Props As Object = Me
        Private zakryvaetsya As Boolean

        ''' <summary>
        ''' Application.Exit in a FormClosing handler asks this window again; Mono, unlike .NET,
        ''' raises FormClosing anew then, so a closing already under way is not raised twice.
        ''' </summary>
        Protected Overrides Sub OnFormClosing(e As FormClosingEventArgs)
            If zakryvaetsya Then Return
            zakryvaetsya = True
            MyBase.OnFormClosing(e)
            zakryvaetsya = False
        End Sub
    End Class

    ''' <summary>
    ''' A text box. Allowchars holds the characters that may be typed into it, empty for any.
    ''' </summary>
    Public Class runT
        Inherits TextBox
        Public Allowchars As String = ""
        Public ReadOnly Property Props As Object = Me
        Public ReadOnly Property MyObj As Object = Me
    End Class

    Public Class runB
        Inherits Button
        Public ReadOnly Property MyObj As Object = Me
    End Class

    ''' <summary>
    ''' A browser that remembers the last link that its status line showed.
    ''' </summary>
    Public Class runW
        Inherits WebBrowser
        Public lastLink As String = ""
        Public ReadOnly Property Props As Object = Me
    End Class

    Public Class runL
        Inherits ComboBox
        Public ReadOnly Property Props As Object = Me
    End Class

    Public Class runP
        Inherits PictureBox
        Public ReadOnly Property Props As Object = Me
    End Class

    ''' <summary>
    ''' A memory: one value that the handlers keep between their steps.
    ''' </summary>
    Public Class runM
        Public Value As Object = ""
        Public ReadOnly Property Props As Object = Me
    End Class

    ''' <summary>
    ''' The internet object. Executequery sends Httpmethod to Urltogo, with Contentquery as its body
    ''' when there is one, follows no redirect and raises ReceivedResponse with the reply in
    ''' Resultquery and the redirect's absolute address, or "", in Urlredirect. When the environment
    ''' variable SERVER_URL is set, every request goes to its scheme, host and port instead.
    ''' </summary>
    Public Class runI
        Public Event ReceivedResponse(sender As Object, e As EventArgs)
        Public Urltogo As String = ""
        Public Httpmethod As String = "GET"
        Public Contentquery As String = ""
        Public Contenttype As String = ""
        Public Urlredirect As String = ""
        Public Resultquery As Object = ""
        Public ReadOnly Property Props As Object = Me
        Public ReadOnly Property MyObj As Object = Me

        Public Sub Executequery()
            Dim zapros As HttpWebRequest = WebRequest.Create(Adres(New Uri(Urltogo)))
            zapros.Method = Httpmethod
            zapros.AllowAutoRedirect = False
            If Contentquery <> "" Then
                zapros.ContentType = Contenttype
                Dim telo = Encoding.UTF8.GetBytes(Contentquery)
                Using potok = zapros.GetRequestStream()
                    potok.Write(telo, 0, telo.Length)
                End Using
            End If
            Using otvet = zapros.GetResponse(), chtenie As New StreamReader(otvet.GetResponseStream())
                Dim kuda = otvet.Headers("Location")
                Urlredirect = If(kuda Is Nothing, "", New Uri(New Uri(Urltogo), kuda).AbsoluteUri)
                Resultquery = chtenie.ReadToEnd()
            End Using
            RaiseEvent ReceivedResponse(Me, EventArgs.Empty)
        End Sub

        ''' <summary>
        ''' Fetches a picture whose address is given relative to the page last asked for, and leaves
        ''' it, as an Image, in Resultquery. kartinka is Да: the file is a picture.
        ''' </summary>
        Public Sub Downloadfile(address As String, kartinka As String)
            Dim dannye = New WebClient().DownloadData(Adres(New Uri(New Uri(Urltogo), address)))
            Resultquery = Image.FromStream(New MemoryStream(dannye))
        End Sub

        Private Shared Function Adres(url As Uri) As Uri
            Dim server = Environment.GetEnvironmentVariable("SERVER_URL")
            If server = "" Then Return url
            Dim kuda As New UriBuilder(url), tuda As New Uri(server)
            kuda.Scheme = tuda.Scheme
            kuda.Host = tuda.Host
            kuda.Port = tuda.Port
            Return kuda.Uri
        End Function
    End Class

    ''' <summary>
    ''' The text object. Positions count from 1; Indexofignorecase gives 0 when the text is absent.
    ''' </summary>
    Public Class runText
        Public ReadOnly Property Props As Object = Me

        Public Function Indexofignorecase(text As String, what As String, start As Integer) As Integer
            Return InStr(start, text, what, CompareMethod.Text)
        End Function

        Public Function Charslength(text As String) As Integer
            Return Len(text)
        End Function

        Public Function Substring(text As String, start As Integer, length As Integer) As String
            Return Mid(text, start, length)
        End Function
    End Class

    ''' <summary>
    ''' The message object. ок, the only buttons that the handlers ask for, is one OK button.
    ''' </summary>
    Public Class runMessage
        Public ReadOnly Property Props As Object = Me

        Public Function Showmessage(text As String, knopki As String, ikonka As String, zagolovok As String) As DialogResult
            Dim znachok = If(UCase(ikonka) = "ОШИБКА", MessageBoxIcon.Error, If(UCase(ikonka) = "ИНФОРМАЦИОННОЕ", MessageBoxIcon.Information, MessageBoxIcon.None))
            Return MessageBox.Show(text, zagolovok, MessageBoxButtons.OK, znachok)
        End Function
    End Class

    ''' <summary>
    ''' One event while its handler runs; Zavershit ends it.
    ''' </summary>
    Public Class PropertysSobyt
        Private sobyt As EventArgs

        Public Sub New(obj As Object, e As EventArgs, param As Object, name As String)
            sobyt = e
        End Sub

        ''' <summary>
        ''' The event's parameter by its upper-case name: НАЖАТАЯ КЛАВИША, the key of a key event.
        ''' Keys.Enter and Keys.Return are one value, named Enter here on every runtime.
        ''' </summary>
        Public Function ParamyUp(name As String) As Object
            If name = MyZnak & "НАЖАТАЯ КЛАВИША" AndAlso TypeOf sobyt Is KeyEventArgs Then
                Dim klavisha = CType(sobyt, KeyEventArgs).KeyCode
                Return If(klavisha = Keys.Enter, "Enter", klavisha.ToString())
            End If
            Return Nothing
        End Function

        Public Sub Zavershit()
            sobyt = Nothing
        End Sub
    End Class

    ''' <summary>
    ''' The running project: its objects by unique name, and whether it is being built or closed.
    ''' </summary>
    Public Class RunProj
        Public Shared isINITIALIZATED As Boolean
        Public Shared Obekty As New Dictionary(Of String, Object)
        Public isCLOSING As Boolean

        Public Shared Function GetObjFromUniqName(name As String) As Object
            Return Obekty(name)
        End Function
    End Class

    Public Module Vypolnenie
        Public proj As New RunProj
        Public Const MyZnak As String = "@"

        Public Function DaOrNet(znachenie As Object) As Boolean
            Return UCase(znachenie) = "ДА"
        End Function

        ''' <summary>
        ''' One language here: the text as given.
        ''' </summary>
        Public Function trans(text As String, a As Boolean, b As Boolean, c As Boolean, d As Boolean) As String
            Return text
        End Function

        Public Function returnBoolean(znachenie As Object) As Boolean
            Return CBool(znachenie)
        End Function

        Public Function ToDouble(znachenie As Object) As Double
            Return CDbl(znachenie)
        End Function

        ''' <summary>
        ''' True, so the key is swallowed, for a typed character outside the box's Allowchars;
        ''' control keys always pass.
        ''' </summary>
        Public Function TextBoxAllow(sender As Object, e As KeyPressEventArgs) As Boolean
            Return sender.Allowchars <> "" AndAlso Not Char.IsControl(e.KeyChar) AndAlso InStr(sender.Allowchars, e.KeyChar) = 0
        End Function

        ''' <summary>
        ''' A browser opens no new window: the link goes to the same browser.
        ''' </summary>
        Public Sub WebBrowser_NewWindowNado(sender As Object, e As ComponentModel.CancelEventArgs)
            e.Cancel = True
            sender.Navigate(sender.lastLink)
        End Sub
    End Module

End Namespace
