''' <summary>
''' The start: builds the three windows and their objects, puts each into its WithEvents field of
''' CodeAlg, so that the Handles clauses bind, registers it under its unique name and runs Окно1.
''' </summary>
Module Start

    Sub Main()
        Postroit()
        Application.Run(Окно10Окно10)
    End Sub

    ''' <summary>
    ''' Builds the program as Main does, with RunProj.isINITIALIZATED set meanwhile.
    ''' </summary>
    Public Sub Postroit()
        RunProj.isINITIALIZATED = True
        Окно10Окно10 = Okno("Окно1", New runF With {.Text = "Регистрация", .MainForm = "Да"})
        Окно10ТекстНик0 = Pole(Окно10Окно10, "ТекстНик", "Ник", New runT)
        Окно10ТекстПочта0 = Pole(Окно10Окно10, "ТекстПочта", "Почта", New runT)
        Окно10ТекстПароль0 = Pole(Окно10Окно10, "ТекстПароль", "Пароль", New runT With {.PasswordChar = "*"c})
        Dim vopros As runL = Pole(Окно10Окно10, "СписокВопрос", "Вопрос", New runL)
        vopros.Items.AddRange({"Девичья фамилия матери?", "Кличка первого питомца?", "Любимая книга?"})
        vopros.SelectedIndex = 0
        Окно10ТекстОтвет0 = Pole(Окно10Окно10, "ТекстОтвет", "Ответ", New runT)
        Окно10КнопкаРегистрация0 = Pole(Окно10Окно10, "КнопкаРегистрация", "", New runB With {.Text = "Регистрация"})
        Окно10Браузер10 = Pole(Окно10Окно10, "Браузер1", "", New runW With {.Height = 200})
        Окно10Интернет10 = Obekt("Окно1.Интернет1", New runI)
        For Each pamyat In {"ПамятьАргументы", "ПамятьПоиска", "ПамятьПоиска2", "ПамятьПеременная"}
            Obekt("Окно1." & pamyat, New runM)
        Next
        Окно20Окно20 = Okno("Окно2", New runF With {.Text = "Слово с картинки"})
        Pole(Окно20Окно20, "Рисунок1", "", New runP With {.Height = 60, .SizeMode = PictureBoxSizeMode.Zoom})
        Окно20Текст10 = Pole(Окно20Окно20, "Текст1", "Слово", New runT)
        Окно20Кнопка10 = Pole(Окно20Окно20, "Кнопка1", "", New runB With {.Text = "Готово"})
        _Полезные_объекты0_Полезные_объекты0 = Okno("_Полезные объекты", New runF)
        Obekt("_Полезные объекты._Текст", New runText)
        Obekt("_Полезные объекты._Показать сообщение", New runMessage)
        RunProj.isINITIALIZATED = False
    End Sub

    Private Function Obekt(imya As String, chto As Object) As Object
        RunProj.Obekty(imya) = chto
        Return chto
    End Function

    Private Function Okno(imya As String, forma As runF) As runF
        forma.Name = imya
        forma.ClientSize = New Size(400, 10)
        Return Obekt(imya & "." & imya, forma)
    End Function

    ''' <summary>
    ''' Puts the control below the last one of its window, with its caption on the left.
    ''' </summary>
    Private Function Pole(okno As runF, imya As String, podpis As String, element As Control) As Object
        Dim y = okno.ClientSize.Height
        If podpis <> "" Then okno.Controls.Add(New Label With {.Text = podpis, .Location = New Point(10, y + 3), .AutoSize = True})
        element.SetBounds(100, y, 290, element.Height)
        okno.Controls.Add(element)
        okno.ClientSize = New Size(400, y + element.Height + 10)
        Return Obekt(okno.Name & "." & imya, element)
    End Function

End Module
