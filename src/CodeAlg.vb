Partial Module CodeAlg

    ''' <summary>
    ''' The three runF windows are declared WithEvents so their Handles clauses bind, and all three
    ''' share the same dispose and closing pattern below.
    ''' </summary>
    Public WithEvents Окно10Окно10 As runF
    ''' <summary>
    ''' The ReceivedResponse event of this object drives the handler at the end of the module.
    ''' </summary>
    Public WithEvents Окно10Интернет10 As runI
    Public WithEvents Окно20Окно20 As runF
    Public WithEvents _Полезные_объекты0_Полезные_объекты0 As runF
    Public WithEvents Окно10ТекстНик0 As runT
    Public WithEvents Окно10ТекстПочта0 As runT
    Public WithEvents Окно10ТекстПароль0 As runT
    Public WithEvents Окно10ТекстОтвет0 As runT
    Public WithEvents Окно10КнопкаРегистрация0 As runB
    Public WithEvents Окно10Браузер10 As runW

    ''' <summary>
    ''' When the window's MainForm property passes DaOrNet, proj.isCLOSING is set before exiting, so
    ''' the FormClosing handlers that run during Application.Exit take the exit branch instead of
    ''' cancelling.
    ''' </summary>
    Public Sub Окно10Окно10_DisposedEnd(sender As Object, e As EventArgs) Handles Окно10Окно10.Disposed
        If DaOrNet(Окно10Окно10.Props.MainForm) Then
            proj.isCLOSING = True
            Application.Exit()
        End If
    End Sub

    ''' <summary>
    ''' There are three outcomes: CancelClose blocks the close outright; a MainForm matching
    ''' trans("Да") case-insensitively, or an exit already under way, hides the window and ends the
    ''' application; anything else cancels the close and only hides the window, keeping the form
    ''' alive.
    ''' </summary>
    Public Sub Окно10Окно10_FormClosingNado(sender As Object, e As FormClosingEventArgs) Handles Окно10Окно10.FormClosing
        If DaOrNet(Окно10Окно10.Props.CancelClose) Then
            e.Cancel = True
        Else
            '=включ -пропустить ПоказProc
            If UCase(Окно10Окно10.Props.MainForm) = UCase(trans("Да", False, False, False, False)) Or proj.isCLOSING Then
                Окно10Окно10.Hide()
                '-- конец блока alg

                'закрываем проект
                Application.Exit()

            Else
                '=включ -пропустить ПоказProc
                e.Cancel = True
                Окно10Окно10.Hide()
                '--конец блока alg

            End If
        End If
    End Sub

    ''' <summary>
    ''' Sender is late-bound Object, so this relies on the browser exposing StatusText and lastLink
    ''' at run time, and a mismatch fails only when the event fires.
    ''' </summary>
    Public Sub Окно10Браузер10_StatusTextChangedNado(sender As Object, e As EventArgs) Handles Окно10Браузер10.StatusTextChanged
        '=включпоказproc
        If sender.StatusText <> "" AndAlso Uri.IsWellFormedUriString(sender.StatusText, UriKind.Absolute) = True Then
            ' Only non-empty text that parses as an absolute URI is stored, so plain status messages
            ' or an empty status never overwrite the last remembered link.
            sender.lastLink = sender.StatusText
        End If
        '=конецпоказproc

    End Sub

    ''' <summary>
    ''' Popup handling lives in the shared WebBrowser_NewWindowNado, so any change there applies to
    ''' every browser routed to it.
    ''' </summary>
    Public Sub Окно10Браузер10_NewWindowNado(sender As Object, e As ComponentModel.CancelEventArgs) Handles Окно10Браузер10.NewWindow
        WebBrowser_NewWindowNado(sender, e)
    End Sub

    ''' <summary>
    ''' Setting Handled to True swallows the key, so a True result from TextBoxAllow rejects the
    ''' character.
    ''' </summary>
    Public Sub Окно10ТекстПочта0_KeyPressNado(sender As Object, e As KeyPressEventArgs) Handles Окно10ТекстПочта0.KeyPress
        e.Handled = TextBoxAllow(sender, e)
    End Sub

    Public Sub Окно10ТекстНик0_KeyPressNado(sender As Object, e As KeyPressEventArgs) Handles Окно10ТекстНик0.KeyPress
        e.Handled = TextBoxAllow(sender, e)
    End Sub

    Public Sub Окно10ТекстОтвет0_KeyPressNado(sender As Object, e As KeyPressEventArgs) Handles Окно10ТекстОтвет0.KeyPress
        e.Handled = TextBoxAllow(sender, e)
    End Sub

    Public Sub Окно10ТекстПароль0_KeyPressNado(sender As Object, e As KeyPressEventArgs) Handles Окно10ТекстПароль0.KeyPress
        e.Handled = TextBoxAllow(sender, e)
    End Sub

    ''' <summary>
    ''' This has the same dispose logic as the first window, so a change to one should usually be
    ''' made to all three.
    ''' </summary>
    Public Sub Окно20Окно20_DisposedEnd(sender As Object, e As EventArgs) Handles Окно20Окно20.Disposed
        If DaOrNet(Окно20Окно20.Props.MainForm) Then
            proj.isCLOSING = True
            Application.Exit()
        End If
    End Sub

    ''' <summary>
    ''' This has the same three-way close decision as the first window's FormClosing handler.
    ''' </summary>
    Public Sub Окно20Окно20_FormClosingNado(sender As Object, e As FormClosingEventArgs) Handles Окно20Окно20.FormClosing
        If DaOrNet(Окно20Окно20.Props.CancelClose) Then
            e.Cancel = True
        Else
            '=включ -пропустить ПоказProc
            If UCase(Окно20Окно20.Props.MainForm) = UCase(trans("Да", False, False, False, False)) Or proj.isCLOSING Then
                Окно20Окно20.Hide()
                '-- конец блока alg

                'закрываем проект
                Application.Exit()

            Else
                '=включ -пропустить ПоказProc
                e.Cancel = True
                Окно20Окно20.Hide()
                '--конец блока alg

            End If
        End If
    End Sub

    Public Sub Окно20Текст10_KeyPressNado(sender As Object, e As KeyPressEventArgs) Handles Окно20Текст10.KeyPress
        e.Handled = TextBoxAllow(sender, e)
    End Sub

    ''' <summary>
    ''' Any of the three windows can end the application when disposed, depending on its own
    ''' MainForm property.
    ''' </summary>
    Public Sub _Полезные_объекты0_Полезные_объекты0_DisposedEnd(sender As Object, e As EventArgs) Handles _Полезные_объекты0_Полезные_объекты0.Disposed
        If DaOrNet(_Полезные_объекты0_Полезные_объекты0.Props.MainForm) Then
            proj.isCLOSING = True
            Application.Exit()
        End If
    End Sub

    Public Sub _Полезные_объекты0_Полезные_объекты0_FormClosingNado(sender As Object, e As FormClosingEventArgs) Handles _Полезные_объекты0_Полезные_объекты0.FormClosing
        If DaOrNet(_Полезные_объекты0_Полезные_объекты0.Props.CancelClose) Then
            e.Cancel = True
        Else
            '=включ -пропустить ПоказProc
            If UCase(_Полезные_объекты0_Полезные_объекты0.Props.MainForm) = UCase(trans("Да", False, False, False, False)) Or proj.isCLOSING Then
                _Полезные_объекты0_Полезные_объекты0.Hide()
                '-- конец блока alg

                'закрываем проект
                Application.Exit()

            Else
                '=включ -пропустить ПоказProc
                e.Cancel = True
                _Полезные_объекты0_Полезные_объекты0.Hide()
                '--конец блока alg

            End If
        End If
    End Sub

    ''' <summary>
    ''' Responses that arrive while RunProj.isINITIALIZATED is set are dropped before any event
    ''' state is built. Afterwards the query result is copied into the browser's Documenttext, so
    ''' the server reply is rendered as a page. Both objects are found by unique name string at run
    ''' time, so renaming either one breaks this lookup without a compile error.
    ''' </summary>
    Public Sub Окно10Интернет10_Receivedresponse(sender As Object, e As EventArgs) Handles Окно10Интернет10.ReceivedResponse
        '=включ -пропустить ПоказProc
        If RunProj.isINITIALIZATED Then Return
        '--конец блока alg

        Dim psob As New PropertysSobyt(Окно10Интернет10.MyObj, e, Nothing, "Пришел ответ")

        '+++++++++++ Своя разраб ++++++++++++++++
        RunProj.GetObjFromUniqName("Окно1.Браузер1").Props.Documenttext = RunProj.GetObjFromUniqName("Окно1.Интернет1").Props.Resultquery()
        '----------- Конец Своя разраб -------------

        psob.Zavershit()
    End Sub

End Module
