Imports Kennedy.ManagedHooks
Imports System.Data.SqlClient
Imports fmEXEinside


Partial Module CodeAlg

    ''' <summary>
    ''' Handles the button click by hiding the second window, appending the typed word to the stored
    ''' form arguments and posting them to the registration page through the shared internet object.
    ''' If the response names a redirect URL, it fetches that page and cuts the account number out
    ''' of its HTML. Otherwise it cuts the error text out of the first response. Both branches scan
    ''' Resultquery with the same pair of memory objects: one holds the value's start and the other
    ''' its end.
    ''' </summary>
    Public Sub Окно20Кнопка10_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Окно20Кнопка10.Click
        ' Exits at once while RunProj.isINITIALIZATED is set, so the rest of the body runs only
        ' after that flag is cleared.
        If RunProj.isINITIALIZATED Then Exit Sub

        ' Opened here and closed by Zavershit at the end; there is no Try block, so an exception
        ' in between skips the closing call.
        Dim psob As New PropertysSobyt(Окно20Кнопка10.MyObj, e, Nothing, "Клик")

        '_____________________________________________________________________________________
        RunProj.GetObjFromUniqName("Окно2.Окно2").Props.Hide()
        ' Appends "word=<text>&" to whatever ПамятьАргументы already holds, so the value grows
        ' with every click.
        RunProj.GetObjFromUniqName("Окно1.ПамятьАргументы").Props.Value = RunProj.GetObjFromUniqName("Окно1.ПамятьАргументы").Props.Value & "word=" & WebUtility.UrlEncode(RunProj.GetObjFromUniqName("Окно2.Текст1").Props.Text) & "&"
        ' Executequery reads the target, body, content type and method, so all four must be set
        ' before it is called.
        RunProj.GetObjFromUniqName("Окно1.Интернет1").Props.Urltogo = "https://www.icq.com/register/index.php"
        RunProj.GetObjFromUniqName("Окно1.Интернет1").Props.Contentquery = RunProj.GetObjFromUniqName("Окно1.ПамятьАргументы").Props.Value
        RunProj.GetObjFromUniqName("Окно1.Интернет1").Props.Contenttype = "application/x-www-form-urlencoded"
        RunProj.GetObjFromUniqName("Окно1.Интернет1").Props.Httpmethod = "POST"
        RunProj.GetObjFromUniqName("Окно1.Интернет1").Props.Executequery()

        ' A non-empty redirect URL is taken as success.
        If returnBoolean(RunProj.GetObjFromUniqName("Окно1.Интернет1").Props.Urlredirect <> "") Then
            RunProj.GetObjFromUniqName("Окно1.Интернет1").Props.Urltogo = RunProj.GetObjFromUniqName("Окно1.Интернет1").Props.Urlredirect
            ' Fetches the redirect target with the same object, so Resultquery now holds that
            ' page.
            RunProj.GetObjFromUniqName("Окно1.Интернет1").Props.Executequery()
            RunProj.GetObjFromUniqName("Окно1.ПамятьПоиска").Props.Value = RunProj.GetObjFromUniqName("_Полезные объекты._Текст").Props.Indexofignorecase(RunProj.GetObjFromUniqName("Окно1.Интернет1").Props.Resultquery, "id=""uin"">", 1)
            ' Moves the start past the 9-character marker, so a marker found at 100 gives a start
            ' of 109.
            RunProj.GetObjFromUniqName("Окно1.ПамятьПоиска").Props.Value = ToDouble(RunProj.GetObjFromUniqName("Окно1.ПамятьПоиска").Props.Value) + ToDouble(RunProj.GetObjFromUniqName("_Полезные объекты._Текст").Props.Charslength("id=""uin"">"))
            RunProj.GetObjFromUniqName("Окно1.ПамятьПоиска2").Props.Value = RunProj.GetObjFromUniqName("_Полезные объекты._Текст").Props.Indexofignorecase(RunProj.GetObjFromUniqName("Окно1.Интернет1").Props.Resultquery, ".", RunProj.GetObjFromUniqName("Окно1.ПамятьПоиска").Props.Value)
            ' If the next "." is at 118, the length is 118 − 109 = 9.
            RunProj.GetObjFromUniqName("Окно1.ПамятьПеременная").Props.Value = RunProj.GetObjFromUniqName("_Полезные объекты._Текст").Props.Substring(RunProj.GetObjFromUniqName("Окно1.Интернет1").Props.Resultquery, RunProj.GetObjFromUniqName("Окно1.ПамятьПоиска").Props.Value, ToDouble(RunProj.GetObjFromUniqName("Окно1.ПамятьПоиска2").Props.Value) - ToDouble(RunProj.GetObjFromUniqName("Окно1.ПамятьПоиска").Props.Value))
            RunProj.GetObjFromUniqName("_Полезные объекты._Показать сообщение").Props.Showmessage("Поздравляем! Вы только что зарегистрировали номер аськи! " & vbNewLine & "Вот он: " & RunProj.GetObjFromUniqName("Окно1.ПамятьПеременная").Props.Value, "ок", "информационное", "Регистрация")

        Else
            RunProj.GetObjFromUniqName("Окно1.ПамятьПоиска").Props.Value = RunProj.GetObjFromUniqName("_Полезные объекты._Текст").Props.Indexofignorecase(RunProj.GetObjFromUniqName("Окно1.Интернет1").Props.Resultquery, "class=""errorBox"">", 1)
            ' Skips the 17-character error marker in the same way.
            RunProj.GetObjFromUniqName("Окно1.ПамятьПоиска").Props.Value = ToDouble(RunProj.GetObjFromUniqName("Окно1.ПамятьПоиска").Props.Value) + ToDouble(RunProj.GetObjFromUniqName("_Полезные объекты._Текст").Props.Charslength("class=""errorBox"">"))
            ' The error text ends at the next "<" after that start.
            RunProj.GetObjFromUniqName("Окно1.ПамятьПоиска2").Props.Value = RunProj.GetObjFromUniqName("_Полезные объекты._Текст").Props.Indexofignorecase(RunProj.GetObjFromUniqName("Окно1.Интернет1").Props.Resultquery, "<", RunProj.GetObjFromUniqName("Окно1.ПамятьПоиска").Props.Value)
            RunProj.GetObjFromUniqName("Окно1.ПамятьПеременная").Props.Value = RunProj.GetObjFromUniqName("_Полезные объекты._Текст").Props.Substring(RunProj.GetObjFromUniqName("Окно1.Интернет1").Props.Resultquery, RunProj.GetObjFromUniqName("Окно1.ПамятьПоиска").Props.Value, ToDouble(RunProj.GetObjFromUniqName("Окно1.ПамятьПоиска2").Props.Value) - ToDouble(RunProj.GetObjFromUniqName("Окно1.ПамятьПоиска").Props.Value))
            ' Shows the extracted error text under a fixed heading.
            RunProj.GetObjFromUniqName("_Полезные объекты._Показать сообщение").Props.Showmessage("Ошибка заполнения формы регистрации:" & vbNewLine & RunProj.GetObjFromUniqName("Окно1.ПамятьПеременная").Props.Value, "ок", "ошибка", "Регистрация")
        End If

        ' Closes the object opened at the start, on both branches.
        psob.Zavershit()

    End Sub

End Module
