' Handles the window's settings, the user's keyboard shortcut and a few click-through simulator
' commands. Saving writes the window bounds, the selected image index, both slider values and the
' saved shortcut into fixed records of a random-access file. A shortcut is recorded as the
' user-facing key names joined with "+". Those names go to the screen as key buttons, and they go
' to SimConnectInstance for registration; the combination form turns each one into a simulator
' name. Key releases on the window compare the keys just pressed with the saved shortcut and
' toggle the window between normal and minimized.
Option Explicit On
Option Infer Off
Option Strict On
Imports System.Windows.Threading
Imports System.Windows
Imports System.Windows.Controls
Imports System.Windows.Media.Animation
Imports System.Windows.Shapes
Imports Microsoft.FlightSimulator.SimConnect
Partial Public Class MainWindow
    Inherits System.Windows.Window

    ''' <summary>
    ''' Built from the APPDATA environment variable. FileOpen can create the file itself, but the
    ''' folders in this path must already exist.
    ''' </summary>
    Private ReadOnly Файл_настроек As String = Environment.GetEnvironmentVariable("appdata") & "\AlmeTo\FHP\FHPsettings.bin"
    ''' <summary>
    ''' The combination being typed into the text box, cleared after each recording. It starts as
    ''' Nothing, which VB's "=" treats as equal to "", so the first key press starts a fresh
    ''' combination.
    ''' </summary>
    Private Новое_сочетание_клавиш As String
    ''' <summary>
    ''' Keys pressed on the window since the last key release. Every release empties it again.
    ''' </summary>
    Dim Введенное_в_FHP_сочетание_клавиш As String
    ''' <summary>
    ''' The active shortcut in user-facing form, such as "LeftCtrl+F1". It is saved in record 12 and
    ''' handed to the simulator for removal before it is replaced.
    ''' </summary>
    Public Сохраненное_в_FHP_сочетание_клавиш As String


    ''' <summary>
    ''' Opens file number 1 with 154-byte records, so each value sits in its own record. The record
    ''' number passed to FilePut, not the order of the calls, decides where a value lands. Any
    ''' reader must use the same numbers and types, and records 1 to 4 are left as they are.
    ''' </summary>
    Private Sub cmdSaveSettings(ByVal sender As Object, ByVal e As System.Windows.Input.MouseButtonEventArgs)
        ' Открываю файл, организую секторную запись по 154 байта в секторе
        FileOpen(1, Файл_настроек, OpenMode.Random, , , 154)
        FilePut(1, Left, 5)
        FilePut(1, Top, 6)
        FilePut(1, Width, 7)
        FilePut(1, Height, 8)
        FilePut(1, Индекс_выбранного_изображения, 9)
        FilePut(1, SliderBright.Value, 10)
        FilePut(1, SliderOpacity.Value, 11)
        FilePut(1, Сохраненное_в_FHP_сочетание_клавиш, 12)
        ' закрываем файл
        FileClose(1)
        Сохранение_позиции_и_масштаба()
        ' Hiding the button marks the settings as saved. Slider releases and a new shortcut show
        ' it again.
        btnSaveSettings.Visibility = Visibility.Hidden
    End Sub

    ''' <summary>
    ''' Releasing the mouse on either slider marks the settings as unsaved by showing the save
    ''' button.
    ''' </summary>
    Private Sub evntChangeSettings(ByVal sender As Object, ByVal e As System.Windows.Input.MouseButtonEventArgs) Handles SliderBright.PreviewMouseUp, SliderOpacity.PreviewMouseUp
        btnSaveSettings.Visibility = Visibility.Visible
    End Sub

    ''' <summary>
    ''' Turns a WPF Key name into the label that is stored and shown. For example, "D7" becomes "7",
    ''' "Oem3" becomes "`" and "Back" becomes "Backspace". Names that are not listed, such as "F1"
    ''' or "LeftCtrl", pass through unchanged. No result contains "+", so "+" can safely act as the
    ''' separator in combinations; this is why OemPlus becomes "Plus".
    ''' </summary>
    Public Function Привидение_название_клавиши_к_понятному_пользователю(ByVal Название_клавиши As String) As String
        Dim Подготовленное_для_пользователя_название As String
        Подготовленное_для_пользователя_название = Название_клавиши
        If Название_клавиши.Length > 1 Then
            ' The outer length check keeps index 1 in range. This is needed because "And"
            ' evaluates both operands.
            If Название_клавиши(0) = "D" And Char.IsDigit(Название_клавиши(1)) Then
                Подготовленное_для_пользователя_название = Название_клавиши.Replace("D", "")
            End If
        End If

        ' The Select tests the original name, so a stripped digit name matches no case and keeps
        ' its stripped value.
        Select Case Название_клавиши
            Case "Divide"
                Подготовленное_для_пользователя_название = "Num /"
            Case "Multiply"
                Подготовленное_для_пользователя_название = "*"
            Case "Subtract"
                Подготовленное_для_пользователя_название = "NumMinus"
            Case "Add"
                Подготовленное_для_пользователя_название = "NumPlus"
            Case "Oem3"
                Подготовленное_для_пользователя_название = "`"
            Case "OemMinus"
                Подготовленное_для_пользователя_название = "Minus"
            Case "OemPlus"
                Подготовленное_для_пользователя_название = "Plus"
            Case "Oem5"
                Подготовленное_для_пользователя_название = "\"
            Case "Back"
                Подготовленное_для_пользователя_название = "Backspace"
            Case "OemComma"
                Подготовленное_для_пользователя_название = ","
            Case "OemPeriod"
                Подготовленное_для_пользователя_название = "."
            Case "OemQuestion"
                Подготовленное_для_пользователя_название = "/"
            Case "OemOpenBrackets"
                Подготовленное_для_пользователя_название = "["
            Case "Oem6"
                Подготовленное_для_пользователя_название = "]"
            Case "Oem1"
                Подготовленное_для_пользователя_название = ";"
            Case "OemQuotes"
                Подготовленное_для_пользователя_название = "'"
            Case "Return"
                Подготовленное_для_пользователя_название = "Enter"
            Case "Escape"
                Подготовленное_для_пользователя_название = "Esc"
            Case "Capital"
                Подготовленное_для_пользователя_название = "CapsLock"
            Case "System"
                Подготовленное_для_пользователя_название = "Alt"
            Case "LWin"
                Подготовленное_для_пользователя_название = "LeftWin"
            Case "RWin"
                Подготовленное_для_пользователя_название = "RightWin"
            Case Else
                ' Результат не должен быть изменен
        End Select
        Return Подготовленное_для_пользователя_название
    End Function

    ''' <summary>
    ''' Expects a user-facing label from the function above, not a raw Key name; labels such as "Num
    ''' /", "`" and "Alt" exist only after that conversion. For example, "Home" becomes "Num_7",
    ''' "Alt" becomes "VK_LMENU", and unlisted labels like "F1" or "7" stay as they are.
    ''' </summary>
    Public Function Привидение_название_клавиши_к_понятному_симу(ByVal Название_клавиши As String) As String
        Dim Подготовленное_для_Sim_название As String
        Подготовленное_для_Sim_название = Название_клавиши
        Подготовленное_для_Sim_название = Подготовленное_для_Sim_название.Replace("NumPad", "VK_NUMPAD")
        Select Case Название_клавиши
            Case "Home"
                Подготовленное_для_Sim_название = "Num_7"
            Case "Up"
                Подготовленное_для_Sim_название = "Num_8"
            Case "PageUp"
                Подготовленное_для_Sim_название = "Num_9"
            Case "Left"
                Подготовленное_для_Sim_название = "Num_4"
            Case "Clear"
                Подготовленное_для_Sim_название = "Num_5"
            Case "Right"
                Подготовленное_для_Sim_название = "Num_6"
            Case "End"
                Подготовленное_для_Sim_название = "Num_1"
            Case "Down"
                Подготовленное_для_Sim_название = "Num_2"
            Case "Next"
                Подготовленное_для_Sim_название = "Num_3"
            Case "Insert"
                Подготовленное_для_Sim_название = "Num_0"
            Case "Delete"
                Подготовленное_для_Sim_название = "Num_Del"
            Case "Num /"
                Подготовленное_для_Sim_название = "VK_DIVIDE"
            Case "*"
                Подготовленное_для_Sim_название = "VK_MULTIPLY"
            Case "NumMinus"
                Подготовленное_для_Sim_название = "VK_SUBTRACT"
            Case "NumPlus"
                Подготовленное_для_Sim_название = "VK_ADD"
            Case "Apps"
                Подготовленное_для_Sim_название = "VK_APPS"
            Case "`"
                Подготовленное_для_Sim_название = "VK_TILDE"
            Case "Minus"
                Подготовленное_для_Sim_название = "VK_MINUS"
            Case "Plus"
                Подготовленное_для_Sim_название = "VK_PLUS"
            Case "\"
                Подготовленное_для_Sim_название = "VK_BACKSLASH"
            Case ","
                Подготовленное_для_Sim_название = "VK_COMMA"
            Case "."
                Подготовленное_для_Sim_название = "VK_PERIOD"
            Case "/"
                Подготовленное_для_Sim_название = "VK_SLASH"
            Case "["
                Подготовленное_для_Sim_название = "VK_LBRACKET"
            Case "]"
                Подготовленное_для_Sim_название = "VK_RBRACKET"
            Case ";"
                Подготовленное_для_Sim_название = "VK_SEMICOLON"
            Case "'"
                Подготовленное_для_Sim_название = "VK_QUOTE"
            Case "CapsLock"
                Подготовленное_для_Sim_название = "Caps_Lock"
            Case "LeftCtrl"
                Подготовленное_для_Sim_название = "VK_LCONTROL"
            Case "RightCtrl"
                Подготовленное_для_Sim_название = "VK_RCONTROL"
            Case "LeftShift"
                Подготовленное_для_Sim_название = "VK_LSHIFT"
            Case "RightShift"
                Подготовленное_для_Sim_название = "VK_RSHIFT"
            Case "Alt"
                Подготовленное_для_Sim_название = "VK_LMENU"
            Case "LeftWin"
                Подготовленное_для_Sim_название = "VK_LWIN"
            Case "RightWin"
                Подготовленное_для_Sim_название = "VK_RWIN"
            Case Else
                ' Результат не должен быть изменен
        End Select
        Return Подготовленное_для_Sim_название
    End Function

    ''' <summary>
    ''' Splits on "+", converts each part and rejoins the parts. For example, "LeftCtrl+7" becomes
    ''' "VK_LCONTROL+7". An empty input splits into one empty part and returns "".
    ''' </summary>
    Public Function Привидение_сочетания_клавиш_к_понятному_симу(ByVal Сочетание_клавиш As String) As String
        Dim Разделенная_строка() As String
        Dim Подготовленное_для_Sim_название As String
        Подготовленное_для_Sim_название = ""
        Разделенная_строка = Сочетание_клавиш.Split("+"c)
        For i As Integer = 0 To Разделенная_строка.Count - 1
            Подготовленное_для_Sim_название &= Привидение_название_клавиши_к_понятному_симу(Разделенная_строка(i))
            ' Adds a separator only between parts, never after the last one.
            If (Разделенная_строка.Count > 1) And i < Разделенная_строка.Count - 1 Then
                Подготовленное_для_Sim_название &= "+"
            End If
        Next
        Привидение_сочетания_клавиш_к_понятному_симу = Подготовленное_для_Sim_название
    End Function

    ''' <summary>
    ''' Builds the new shortcut from key presses in the text box, in the order the keys were
    ''' pressed.
    ''' </summary>
    Public Sub Обработчик_ввода_клавиш_в_TextBox1(ByVal sender As Object, ByVal e As System.Windows.Input.KeyEventArgs)
        ' Auto-repeat from a held key would otherwise append the same key again and again.
        If e.IsRepeat Then
            Exit Sub
        End If
        If (Новое_сочетание_клавиш = "") Then
            Новое_сочетание_клавиш = Привидение_название_клавиши_к_понятному_пользователю(e.Key.ToString())
        Else
            Новое_сочетание_клавиш &= "+"
            Новое_сочетание_клавиш &= Привидение_название_клавиши_к_понятному_пользователю(e.Key.ToString())
        End If
    End Sub

    ''' <summary>
    ''' The first key released ends the new combination, so the shortcut is whatever was held down
    ''' at that moment. The releases of the other held keys find no new combination and change nothing.
    ''' </summary>
    Public Sub Обработчик_отпускания_клавиш_в_TextBox1(ByVal sender As Object, ByVal e As System.Windows.Input.KeyEventArgs)
        ' After the first release has taken the combination, the releases of the other held keys
        ' land here and stop.
        If Новое_сочетание_клавиш = "" Then Exit Sub
        If (Отображение_сочетания_клавиш.Children.Count > 0) Then
            Отображение_сочетания_клавиш.Children.Clear()
        End If
        ' The old shortcut must be removed before the field is overwritten, because this call is
        ' given the old value.
        If SimConnectInstance IsNot Nothing Then
            SimConnectInstance.Удаление_прежнего_сочетания_клавиш(Сохраненное_в_FHP_сочетание_клавиш)
        End If
        Сохраненное_в_FHP_сочетание_клавиш = Новое_сочетание_клавиш
        Визуализация_сочетания_клавиш(Новое_сочетание_клавиш)
        Новое_сочетание_клавиш = ""
        ' Registration runs only after the field and display already hold the new combination.
        If SimConnectInstance IsNot Nothing Then
            SimConnectInstance.Регистрация_Нажатия_клавиш_в_симе()
        End If
        btnSaveSettings.Visibility = Visibility.Visible
    End Sub


    ''' <summary>
    ''' Collects the keys pressed on the window into the same "+"-joined label form used for the
    ''' saved shortcut, so the two strings can be compared directly.
    ''' </summary>
    Public Sub Обработчик_ввода_клавиш_в_FHP(ByVal sender As Object, ByVal e As System.Windows.Input.KeyEventArgs) Handles Window.KeyDown
        If e.IsRepeat Then
            Exit Sub
        End If
        If (Введенное_в_FHP_сочетание_клавиш = "") Then
            Введенное_в_FHP_сочетание_клавиш = Привидение_название_клавиши_к_понятному_пользователю(e.Key.ToString())
        Else
            Введенное_в_FHP_сочетание_клавиш &= "+"
            Введенное_в_FHP_сочетание_клавиш &= Привидение_название_клавиши_к_понятному_пользователю(e.Key.ToString())
        End If
    End Sub

    Public Sub Обработчик_отпускания_клавиш_в_FHP(ByVal sender As Object, ByVal e As System.Windows.Input.KeyEventArgs) Handles Window.KeyUp

        ' A match counts only on the first release. For example, pressing LeftCtrl then F1 gives
        ' "LeftCtrl+F1". Releasing either key compares that string, and the remaining release then
        ' compares "". While the user is changing the shortcut, a match is ignored.
        If (Введенное_в_FHP_сочетание_клавиш = Сохраненное_в_FHP_сочетание_клавиш) And Not Пользователь_меняет_сочетание_клавиш Then
            ' A maximized window is neither minimized nor restored.
            If WindowState = WindowState.Normal Then
                WindowState = WindowState.Minimized
            ElseIf WindowState = WindowState.Minimized Then
                WindowState = WindowState.Normal
            End If
        End If
        Введенное_в_FHP_сочетание_клавиш = ""
        ' The flag suppresses at most one release, because any key release clears it.
        If Пользователь_меняет_сочетание_клавиш Then Пользователь_меняет_сочетание_клавиш = False
    End Sub
    ''' <summary>
    ''' Rebuilds the shortcut display from scratch. For example, "LeftCtrl+F1" becomes a key button,
    ''' a "+" text block and a second key button.
    ''' </summary>
    Public Sub Визуализация_сочетания_клавиш(ByVal Сочетание_клавиш As String)
        Dim Разделенная_строка() As String

        If (Отображение_сочетания_клавиш.Children.Count > 0) Then
            Отображение_сочетания_клавиш.Children.Clear()
        End If

        Разделенная_строка = Сочетание_клавиш.Split("+"c)
        For i As Integer = 0 To Разделенная_строка.Count - 1
            Рисование_кнопки_клавиши(Разделенная_строка(i))
            If (Разделенная_строка.Count > 1) And i < Разделенная_строка.Count - 1 Then
                Dim Плюс_между_клавишами As New TextBlock
                Плюс_между_клавишами.Text = "+"
                Плюс_между_клавишами.FontSize = 9
                Плюс_между_клавишами.Margin = New System.Windows.Thickness(3, 0, 3, 0)
                Отображение_сочетания_клавиш.Children.Add(Плюс_между_клавишами)
            End If
        Next

    End Sub

    ''' <summary>
    ''' Each of these four click handlers sends its command only while SimConnectInstance exists.
    ''' Without a connection, a click does nothing.
    ''' </summary>
    Private Sub ТранспPKGBRK_click(ByVal sender As Object, ByVal e As System.Windows.Input.MouseButtonEventArgs) Handles ТранспPKGBRK.MouseDown
        If SimConnectInstance IsNot Nothing Then SimConnectInstance.Стояночный_тормоз()
    End Sub
    Private Sub ТранспLIGHT_click(ByVal sender As Object, ByVal e As System.Windows.Input.MouseButtonEventArgs) Handles ТранспLIGHT.MouseDown
        If SimConnectInstance IsNot Nothing Then SimConnectInstance.Посадочные_фары()
    End Sub

    Private Sub ТранспGEAR_click(ByVal sender As Object, ByVal e As System.Windows.Input.MouseButtonEventArgs) Handles ТранспGEAR.MouseDown
        If SimConnectInstance IsNot Nothing Then SimConnectInstance.Шасси()
    End Sub
    Private Sub ТранспSPDBRK_click(ByVal sender As Object, ByVal e As System.Windows.Input.MouseButtonEventArgs) Handles ТранспSPDBRK.MouseDown
        If SimConnectInstance IsNot Nothing Then SimConnectInstance.Спойлеры()
    End Sub
End Class
