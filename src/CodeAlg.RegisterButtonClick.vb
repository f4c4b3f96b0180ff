Partial Module CodeAlg
    ''' <summary>
    ''' Runs when the sign-up button is clicked. It loads the sign-up page, builds the form data in
    ''' the ПамятьАргументы memory, picks hidden values out of the loaded page, downloads the
    ''' picture check and then opens Окно2 so the person can type it in.
    ''' </summary>
    Public Sub Окно10КнопкаРегистрация0_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Окно10КнопкаРегистрация0.Click
        ' While the project is still initializing, the handler does nothing, so setting up the
        ' form cannot start a page load.
        If RunProj.isINITIALIZATED = True Then Exit Sub
        ' The event object is paired with Zavershit at the end. It wraps the click for the whole
        ' handler.
        Dim Sobyt As New PropertysSobyt(Окно10КнопкаРегистрация0.MyObj, e, Nothing, "Клик")
        RunProj.GetObjFromUniqName("Окно1.Интернет1").Props.Urltogo = "https://www.icq.com/register/index.php"
        ' After this call, Resultquery holds the page text that every search below reads. Because
        ' the download further down replaces Resultquery, all the page parsing must come before
        ' it.
        RunProj.GetObjFromUniqName("Окно1.Интернет1").Props.Executequery()
        ' Each pair is written as name=value followed by "&", so later pairs can be added straight
        ' on. The entered text goes in URL-encoded, so an &, =, + or space stays inside its value.
        RunProj.GetObjFromUniqName("Окно1.ПамятьАргументы").Props.Value = "nickname=" & WebUtility.UrlEncode(RunProj.GetObjFromUniqName("Окно1.ТекстНик").Props.Text) & "&"
        RunProj.GetObjFromUniqName("Окно1.ПамятьАргументы").Props.Value = RunProj.GetObjFromUniqName("Окно1.ПамятьАргументы").Props.Value & "email=" & WebUtility.UrlEncode(RunProj.GetObjFromUniqName("Окно1.ТекстПочта").Props.Text) & "&"
        RunProj.GetObjFromUniqName("Окно1.ПамятьАргументы").Props.Value = RunProj.GetObjFromUniqName("Окно1.ПамятьАргументы").Props.Value & "password=" & WebUtility.UrlEncode(RunProj.GetObjFromUniqName("Окно1.ТекстПароль").Props.Text) & "&"
        RunProj.GetObjFromUniqName("Окно1.ПамятьАргументы").Props.Value = RunProj.GetObjFromUniqName("Окно1.ПамятьАргументы").Props.Value & "password_confirm=" & WebUtility.UrlEncode(RunProj.GetObjFromUniqName("Окно1.ТекстПароль").Props.Text) & "&"
        ' userq and userq1 both take the chosen question from the same list.
        RunProj.GetObjFromUniqName("Окно1.ПамятьАргументы").Props.Value = RunProj.GetObjFromUniqName("Окно1.ПамятьАргументы").Props.Value & "userq=" & WebUtility.UrlEncode(RunProj.GetObjFromUniqName("Окно1.СписокВопрос").Props.Text) & "&"
        RunProj.GetObjFromUniqName("Окно1.ПамятьАргументы").Props.Value = RunProj.GetObjFromUniqName("Окно1.ПамятьАргументы").Props.Value & "userq1=" & WebUtility.UrlEncode(RunProj.GetObjFromUniqName("Окно1.СписокВопрос").Props.Text) & "&"
        RunProj.GetObjFromUniqName("Окно1.ПамятьАргументы").Props.Value = RunProj.GetObjFromUniqName("Окно1.ПамятьАргументы").Props.Value & "answer1=" & WebUtility.UrlEncode(RunProj.GetObjFromUniqName("Окно1.ТекстОтвет").Props.Text) & "&"
        ' These fields are fixed: the same age, language, service and empty names are sent on
        ' every sign-up.
        RunProj.GetObjFromUniqName("Окно1.ПамятьАргументы").Props.Value = RunProj.GetObjFromUniqName("Окно1.ПамятьАргументы").Props.Value & "qa1=custom&age=20&key=&lang=en&service=30&lg_id=&qtype=user&fname=&lname=&gender=0&"
        ' Finds where the icq_ln marker starts in the page. The ПамятьПоиска and ПамятьПоиска2
        ' memories are reused as scratch positions for every field below.
        RunProj.GetObjFromUniqName("Окно1.ПамятьПоиска").Props.Value = RunProj.GetObjFromUniqName("_Полезные объекты._Текст").Props.Indexofignorecase(RunProj.GetObjFromUniqName("Окно1.Интернет1").Props.Resultquery, "name=""icq_ln"" value=""", 1)
        ' Moves past the marker so the position points at the first character of the value. For
        ' example, if the marker is found at 100, adding its 21 characters gives 121.
        RunProj.GetObjFromUniqName("Окно1.ПамятьПоиска").Props.Value = ToDouble(RunProj.GetObjFromUniqName("Окно1.ПамятьПоиска").Props.Value) + ToDouble(RunProj.GetObjFromUniqName("_Полезные объекты._Текст").Props.Charslength("name=""icq_ln"" value="""))
        ' Looks for the closing quote and bracket, starting at the value, so a match earlier in
        ' the page is never used.
        RunProj.GetObjFromUniqName("Окно1.ПамятьПоиска2").Props.Value = RunProj.GetObjFromUniqName("_Полезные объекты._Текст").Props.Indexofignorecase(RunProj.GetObjFromUniqName("Окно1.Интернет1").Props.Resultquery, """>", RunProj.GetObjFromUniqName("Окно1.ПамятьПоиска").Props.Value)
        ' The length is the end position minus the start. With a start of 121 and a closing quote
        ' at 131, the ten characters between them are taken.
        RunProj.GetObjFromUniqName("Окно1.ПамятьПеременная").Props.Value = RunProj.GetObjFromUniqName("_Полезные объекты._Текст").Props.Substring(RunProj.GetObjFromUniqName("Окно1.Интернет1").Props.Resultquery, RunProj.GetObjFromUniqName("Окно1.ПамятьПоиска").Props.Value, ToDouble(RunProj.GetObjFromUniqName("Окно1.ПамятьПоиска2").Props.Value) - ToDouble(RunProj.GetObjFromUniqName("Окно1.ПамятьПоиска").Props.Value))
        RunProj.GetObjFromUniqName("Окно1.ПамятьАргументы").Props.Value = RunProj.GetObjFromUniqName("Окно1.ПамятьАргументы").Props.Value & "icq_ln=" & RunProj.GetObjFromUniqName("Окно1.ПамятьПеременная").Props.Value & "&"
        ' The gnm value is found in the same way, but its search starts over from the top of the
        ' page.
        RunProj.GetObjFromUniqName("Окно1.ПамятьПоиска").Props.Value = RunProj.GetObjFromUniqName("_Полезные объекты._Текст").Props.Indexofignorecase(RunProj.GetObjFromUniqName("Окно1.Интернет1").Props.Resultquery, "name=""gnm"" value=""", 1)
        RunProj.GetObjFromUniqName("Окно1.ПамятьПоиска").Props.Value = ToDouble(RunProj.GetObjFromUniqName("Окно1.ПамятьПоиска").Props.Value) + ToDouble(RunProj.GetObjFromUniqName("_Полезные объекты._Текст").Props.Charslength("name=""gnm"" value="""))
        RunProj.GetObjFromUniqName("Окно1.ПамятьПоиска2").Props.Value = RunProj.GetObjFromUniqName("_Полезные объекты._Текст").Props.Indexofignorecase(RunProj.GetObjFromUniqName("Окно1.Интернет1").Props.Resultquery, """>", RunProj.GetObjFromUniqName("Окно1.ПамятьПоиска").Props.Value)
        RunProj.GetObjFromUniqName("Окно1.ПамятьПеременная").Props.Value = RunProj.GetObjFromUniqName("_Полезные объекты._Текст").Props.Substring(RunProj.GetObjFromUniqName("Окно1.Интернет1").Props.Resultquery, RunProj.GetObjFromUniqName("Окно1.ПамятьПоиска").Props.Value, ToDouble(RunProj.GetObjFromUniqName("Окно1.ПамятьПоиска2").Props.Value) - ToDouble(RunProj.GetObjFromUniqName("Окно1.ПамятьПоиска").Props.Value))
        RunProj.GetObjFromUniqName("Окно1.ПамятьАргументы").Props.Value = RunProj.GetObjFromUniqName("Окно1.ПамятьАргументы").Props.Value & "gnm=" & RunProj.GetObjFromUniqName("Окно1.ПамятьПеременная").Props.Value & "&"
        ' The image search starts at the end of the gnm value, so the first image after that field
        ' is the one picked.
        RunProj.GetObjFromUniqName("Окно1.ПамятьПоиска").Props.Value = RunProj.GetObjFromUniqName("_Полезные объекты._Текст").Props.Indexofignorecase(RunProj.GetObjFromUniqName("Окно1.Интернет1").Props.Resultquery, "<img src=""", RunProj.GetObjFromUniqName("Окно1.ПамятьПоиска2").Props.Value)
        RunProj.GetObjFromUniqName("Окно1.ПамятьПоиска").Props.Value = ToDouble(RunProj.GetObjFromUniqName("Окно1.ПамятьПоиска").Props.Value) + ToDouble(RunProj.GetObjFromUniqName("_Полезные объекты._Текст").Props.Charslength("<img src="""))
        ' Here the value ends at the next plain quote, not at a quote followed by a bracket.
        RunProj.GetObjFromUniqName("Окно1.ПамятьПоиска2").Props.Value = RunProj.GetObjFromUniqName("_Полезные объекты._Текст").Props.Indexofignorecase(RunProj.GetObjFromUniqName("Окно1.Интернет1").Props.Resultquery, """", RunProj.GetObjFromUniqName("Окно1.ПамятьПоиска").Props.Value)
        RunProj.GetObjFromUniqName("Окно1.ПамятьПеременная").Props.Value = RunProj.GetObjFromUniqName("_Полезные объекты._Текст").Props.Substring(RunProj.GetObjFromUniqName("Окно1.Интернет1").Props.Resultquery, RunProj.GetObjFromUniqName("Окно1.ПамятьПоиска").Props.Value, ToDouble(RunProj.GetObjFromUniqName("Окно1.ПамятьПоиска2").Props.Value) - ToDouble(RunProj.GetObjFromUniqName("Окно1.ПамятьПоиска").Props.Value))
        ' Downloads the image address taken out of the page. After this, Resultquery holds the
        ' downloaded picture and no longer the page text.
        RunProj.GetObjFromUniqName("Окно1.Интернет1").Props.Downloadfile(RunProj.GetObjFromUniqName("Окно1.ПамятьПеременная").Props.Value, "Да")
        RunProj.GetObjFromUniqName("Окно2.Рисунок1").Props.Image = RunProj.GetObjFromUniqName("Окно1.Интернет1").Props.Resultquery
        ' Clears any earlier answer and puts the cursor in the box, so the person can type the
        ' picture text straight away when Окно2 opens.
        RunProj.GetObjFromUniqName("Окно2.Текст1").Props.Text = ""
        RunProj.GetObjFromUniqName("Окно2.Текст1").Props.Focus()
        RunProj.GetObjFromUniqName("Окно2.Текст1").Props.Selectionstart = 1
        RunProj.GetObjFromUniqName("Окно2.Окно2").Props.Show()
        ' Ends the event object that was started at the top of the handler.
        Sobyt.Zavershit()
    End Sub

End Module
