' Stand-in for the sign-up server that the handlers of CodeAlg talk to, which can't be reached from
' here. On 127.0.0.1 and the port of its command line it serves the sign-up form with a picture
' check of a random word, checks the posted form and hands out account numbers, counted up.
Public Module SignupServer

    ''' <summary>
    ''' The picture checks handed out and not used yet: gnm, then {icq_ln, the word}.
    ''' </summary>
    Public Checks As New Dictionary(Of String, String())
    ''' <summary>
    ''' The last account number handed out.
    ''' </summary>
    Public Nomer As Integer = 700000000
    Private sluchai As New Random()

    Sub Main(args As String())
        Serve(CInt(args(0)))
    End Sub

    Public Sub Serve(port As Integer)
        Dim server As New HttpListener()
        server.Prefixes.Add("http://127.0.0.1:" & port & "/")
        server.Start()
        Do
            Answer(server.GetContext())
        Loop
    End Sub

    Private Sub Answer(c As HttpListenerContext)
        Dim otvet = c.Response, page = "", proverka As String() = Nothing
        Select Case c.Request.Url.AbsolutePath
            Case "/register/index.php"
                If c.Request.HttpMethod = "POST" Then
                    Dim fault = Check(HttpUtility.ParseQueryString(New StreamReader(c.Request.InputStream).ReadToEnd()))
                    If fault = "" Then
                        Nomer += 1
                        otvet.Redirect("welcome.php?uin=" & Nomer)
                    Else
                        page = "<div class=""errorBox"">" & fault & "</div>"
                    End If
                End If
                page &= NewForm()
            Case "/register/welcome.php"
                page = "<p id=""uin"">" & c.Request.QueryString("uin") & ". This is your new number.</p>"
            Case "/register/captcha.php"
                If Checks.TryGetValue(If(c.Request.QueryString("gnm"), ""), proverka) Then
                    Send(otvet, Picture(proverka(1)), "image/png")
                    Return
                End If
                otvet.StatusCode = 404
            Case Else
                otvet.StatusCode = 404
        End Select
        Send(otvet, Encoding.UTF8.GetBytes("<html><body>" & page & "</body></html>"), "text/html; charset=utf-8")
    End Sub

    Private Function Check(f As NameValueCollection) As String
        Dim proverka As String() = Nothing
        If Checks.TryGetValue(If(f("gnm"), ""), proverka) Then Checks.Remove(f("gnm"))
        If f("nickname") = "" Then Return "Please choose a nickname."
        If InStr(f("email"), "@") = 0 Then Return "Please enter a valid email address."
        If f("password") = "" OrElse f("password") <> f("password_confirm") Then Return "The passwords are empty or do not match."
        If f("answer1") = "" Then Return "Please answer the secret question."
        If proverka Is Nothing OrElse f("icq_ln") <> proverka(0) Then Return "The form has expired, please try again."
        If LCase(f("word")) <> proverka(1) Then Return "The word in the picture is wrong."
        Return ""
    End Function

    ''' <summary>
    ''' A fresh form: its hidden fields and, after them, the picture of a new word.
    ''' </summary>
    Private Function NewForm() As String
        Dim gnm = Slovo(12), icq_ln = Slovo(8)
        Checks(gnm) = {icq_ln, Slovo(5)}
        Return "<form method=""post"" action=""index.php"">" &
            "<input type=""hidden"" name=""icq_ln"" value=""" & icq_ln & """>" &
            "<input type=""hidden"" name=""gnm"" value=""" & gnm & """>" &
            "<img src=""captcha.php?gnm=" & gnm & """></form>"
    End Function

    Private Function Slovo(dlina As Integer) As String
        Const bukvy = "abcdefghkmnpqrstuvwxyz"
        Return New String(Enumerable.Range(0, dlina).Select(Function(i) bukvy(sluchai.Next(bukvy.Length))).ToArray())
    End Function

    Private Function Picture(slovo As String) As Byte()
        Using kartinka As New Bitmap(120, 40), g = Graphics.FromImage(kartinka), shrift As New Font(FontFamily.GenericSansSerif, 20), png As New MemoryStream()
            g.Clear(Color.White)
            g.DrawString(slovo, shrift, Brushes.Black, 4, 2)
            kartinka.Save(png, ImageFormat.Png)
            Return png.ToArray()
        End Using
    End Function

    Private Sub Send(otvet As HttpListenerResponse, dannye As Byte(), tip As String)
        otvet.ContentType = tip
        otvet.OutputStream.Write(dannye, 0, dannye.Length)
        otvet.Close()
    End Sub

End Module
