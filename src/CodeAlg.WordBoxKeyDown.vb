Partial Module CodeAlg
    Public WithEvents Окно20Кнопка10 As runB
    Public WithEvents Окно20Текст10 As runT

    Public Sub Окно20Текст10_Keydown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Окно20Текст10.KeyDown
        ' Returns before any event object is built while isINITIALIZATED is True.
        If RunProj.isINITIALIZATED = True Then Exit Sub
        Dim sobyt As New PropertysSobyt(Окно20Текст10.MyObj, e, Nothing, "Нажатие вниз кнопки")
        ' Both sides are upper-cased, so any letter case of "enter" matches; the click handler
        ' receives Nothing as its event arguments.
        If returnBoolean(UCase(sobyt.ParamyUp(MyZnak & "НАЖАТАЯ КЛАВИША")) = UCase("enter")) Then
            Окно20Кнопка10_Click(Окно20Кнопка10, Nothing)
        End If
        ' Runs after any simulated click has finished.
        sobyt.Zavershit()
    End Sub
End Module
