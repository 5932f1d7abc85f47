' Window-side handlers for the panel's on-screen controls, each forwarding the user's choice to
' SimConnectInstance and then restyling the control that was used. These cover radio frequency
' cells, the ICAO entry box, the flight timer, TCAS range and display mode buttons, traffic
' selection, background textures, brightness sliders and hotkey editing. Most handlers first check
' SimConnectInstance for Nothing so that clicks before a connection only change the look of the
' buttons. The TCAS blink method shares one DoubleAnimation field and a started flag, so repeated
' calls do not restart it.
Imports Microsoft.FlightSimulator.SimConnect
Imports System.Windows
Imports System.Windows.Input
Imports System.Windows.Media
Imports System.Windows.Media.Animation
Imports System

Partial Public Class MainWindow
    Inherits System.Windows.Window

#Region " Переменные "

    ''' <summary>
    ''' Flipped by Нажали_кнопку on each press; the only other effect of that press is to set
    ''' CanvasVT height.
    ''' </summary>
    Private Нажали_кнопку_b As Boolean
    ''' <summary>
    ''' Guard for Анимация_мигания_красным_TCAS, so the endless blink is started once rather than
    ''' restarted on each call while the warning holds.
    ''' </summary>
    Private Анимация_уже_запущена As Boolean
    Public Первое_включение_информации_об_аэропорте As Boolean
    ''' <summary>
    ''' One animation object shared by both branches of the TCAS blink; the second branch
    ''' reconfigures it to fade back instead of creating a new one.
    ''' </summary>
    Private Анимация As New DoubleAnimation
    ''' <summary>
    ''' Directly prefixed to the relative paths stored in Изображения to get the full path that
    ''' BitmapImage loads.
    ''' </summary>
    Private StartUpPath = AppDomain.CurrentDomain.BaseDirectory

    ''' <summary>
    ''' Count of valid entries in Изображения and the upper bound for index wrap-around in cmdNextBG
    ''' and cmdBackBG.
    ''' </summary>
    Private Число_изображений_в_папке As Integer
    Private Изображения(1000) As String   'Список файлов изображений в папке TEXTURES
    ''' <summary>
    ''' Zero-based position in Изображения; the panel displays it as position plus one.
    ''' </summary>
    Private Индекс_выбранного_изображения As Integer  'Указывает на номер изображения в массиве изображения

#End Region

#Region " Элементы окна "

    Public Plane_icon As System.Windows.Shapes.Path

#End Region

#Region " Обработчики событий таблички выбора частоты "

    ''' <summary>
    ''' Sender is late bound and must expose Content, Name and Background. Val reads the leading
    ''' number of the cell text, so "110.30" becomes 110.3 and is stored as the string "110.3".
    ''' </summary>
    Private Sub Обработчик_ячейки_задания_частоты(На_кого_нажали As Object, e As EventArgs)
        Dim Частота As String = Val(На_кого_нажали.Content)

        ' Val of empty or non-numeric text gives 0, so blank cells neither blink nor tune
        ' anything.
        If Частота = 0 Then Exit Sub 'Если ячейка пустая, то ничего не делать

        'Необходимо сделать анимацию мигания выбранной ячейки
        Dim Анимация As New ColorAnimation
        Анимация.From = Colors.Transparent
        Анимация.To = Colors.LimeGreen
        Анимация.Duration = TimeSpan.FromSeconds(0.1)
        Анимация.AutoReverse = True
        На_кого_нажали.Background = New SolidColorBrush(Colors.Transparent)
        'А теперь стартуем анимацию мигания
        На_кого_нажали.Background.BeginAnimation(SolidColorBrush.ColorProperty, Анимация)

        ' Cells whose name starts with ILS tune NAV. Every other cell passes the part of its name
        ' before the first underscore to SetADF, so a name "X_Y" sends "X" along with the
        ' frequency.
        If На_кого_нажали.Name.StartsWith("ILS") Then 'Если ILSx_Com1 то включить следующее
            SimConnectInstance.SetNAV(Частота)
        Else
            'Из строчки на кнопке найти где числа а где символы, разделительный символ "_"
            Dim Имя_как_массив() As String = На_кого_нажали.Name.Split("_")
            SimConnectInstance.SetADF(Имя_как_массив(0), Частота)
        End If

    End Sub

#End Region

#Region " Обработка кнопки изменения ICAO аэропорта "

    ''' <summary>
    ''' Clicking the airport name swaps it for an edit box prefilled with the current code and fully
    ''' selected, so typing replaces it. The runway panel is cleared and, when connected, the
    ''' nearest-airport list is refilled.
    ''' </summary>
    Private Sub cmdChangeICAO(sender As Object, e As Input.MouseButtonEventArgs) Handles TextBlock_Destination.MouseDown
        TextBlock_Destination.Visibility = Windows.Visibility.Collapsed
        ICAOTextBox.Visibility = Windows.Visibility.Visible
        lblFIND.Visibility = Windows.Visibility.Visible
        ICAOTextBox.Text = TextBlock_Destination.Text
        ICAOTextBox.Focus()
        ICAOTextBox.SelectAll()
        Таблица_полос.Children.Clear()  ' Очистили панель с изображениями полос
        If SimConnectInstance IsNot Nothing Then SimConnectInstance.Заполняем_массив_NearestApt_из_ARPT_RWY()
    End Sub

    ''' <summary>
    ''' Commits the typed code only when the box is non-empty and the sim is connected. The code is
    ''' upper-cased before lookup, then the view switches back to the name display. Otherwise the
    ''' edit box stays open.
    ''' </summary>
    Private Sub cmdFindAptInfo(sender As Object, e As Input.MouseButtonEventArgs)
        If ICAOTextBox.Text <> String.Empty And SimConnectInstance IsNot Nothing Then
            Читаем_ARPT_RWY(ICAOTextBox.Text.ToUpper())
            TextBlock_Destination.Visibility = Windows.Visibility.Visible
            ICAOTextBox.Visibility = Windows.Visibility.Collapsed
            lblFIND.Visibility = Windows.Visibility.Collapsed
        End If
    End Sub

    ''' <summary>
    ''' Enter commits the same way as the FIND label, but without the empty-text check. Space is
    ''' marked handled so it never reaches the box, since ICAO codes contain no spaces.
    ''' </summary>
    Private Sub cmdNewICAO(sender As Object, e As Input.KeyEventArgs) Handles ICAOTextBox.KeyDown
        If e.Key = Input.Key.Enter And SimConnectInstance IsNot Nothing Then
            Читаем_ARPT_RWY(ICAOTextBox.Text.ToUpper())
            TextBlock_Destination.Visibility = Windows.Visibility.Visible  ' отображает найденный аэропорт
            ICAOTextBox.Visibility = Windows.Visibility.Collapsed
            lblFIND.Visibility = Windows.Visibility.Collapsed
        End If
        'Блокировка нажатия пробела при вводе ICAO кода
        If e.Key = Input.Key.Space Then e.Handled = True
    End Sub

#End Region

    Private Sub Нажали_кнопку(sender As Object, e As RoutedEventArgs)

        CanvasVT.Height = 100
        Нажали_кнопку_b = Not Нажали_кнопку_b
    End Sub

#Region "Настройка таймера"

    ''' <summary>
    ''' Toggles the timer and keeps the label in step: a running timer shows STOP with the stop
    ''' style, and a stopped one shows START. FindResource throws if a style key is missing from the
    ''' resources.
    ''' </summary>
    Private Sub btnTimerStartStop(sender As Object, e As Input.MouseButtonEventArgs) Handles lblTimeStart.MouseDown
        If SimConnectInstance Is Nothing Then Exit Sub
        If SimConnectInstance.Timer_On Then
            SimConnectInstance.Timer_On = False
            lblTimeStart.Content = "START"
            lblTimeStart.Style = FindResource("Кнопки_таймера")
        Else
            SimConnectInstance.Timer_On = True
            lblTimeStart.Content = "STOP"
            lblTimeStart.Style = FindResource("Кнопка_таймера_stop")
        End If
    End Sub

    ''' <summary>
    ''' Reset stops the timer and zeroes the start mark, the elapsed time and the time saved before
    ''' the stop. It then turns all three clock hands back to angle 0 so the dial matches the
    ''' counters.
    ''' </summary>
    Private Sub btnTimerReset(sender As Object, e As Input.MouseButtonEventArgs) Handles lblTimeReset.MouseDown
        If SimConnectInstance Is Nothing Then Exit Sub
        SimConnectInstance.Timer_On = False
        lblTimeStart.Content = "START"
        lblTimeStart.Style = FindResource("Кнопки_таймера")
        lblTimeStart.Padding = New Thickness(4, 2, 0, 0)
        SimConnectInstance.Начало_отсчета_таймера = 0
        SimConnectInstance.Прошедшее_время_полета = 0
        SimConnectInstance.Прошедшее_время_полета_до_остановки = 0

        MainWindowInstance.Часовая_стрелка.RenderTransform = New RotateTransform(0)
        MainWindowInstance.Минутная_стрелка.RenderTransform = New RotateTransform(0)
        MainWindowInstance.Секундная_стрелка.RenderTransform = New RotateTransform(0)

    End Sub

#End Region

    'Мигание буквами TCAS если высота самолета ниже (1000 футов + высота аэропорта)
    Public Sub Анимация_мигания_красным_TCAS()
        ' On each call this reads the warning flag. While it is set, the red label is shown and
        ' lblTCAS blinks from 1 to 0 and back every 0.3 s, forever.
        If SimConnectInstance.TCAS_мигание_красным Then
            If Анимация_уже_запущена Then Exit Sub
            lblTCASred.Opacity = 1
            Анимация.From = 1
            Анимация.To = 0
            Анимация.Duration = TimeSpan.FromSeconds(0.3)
            Анимация.AutoReverse = True
            Анимация.RepeatBehavior = RepeatBehavior.Forever 'Бесконечное повторение анимации
            MainWindowInstance.lblTCAS.BeginAnimation(OpacityProperty, Анимация)
            Анимация_уже_запущена = True
        Else
            ' When the warning clears, the red label is hidden. A one-shot animation from the
            ' label's current opacity to 1 replaces the endless blink on the same property, so the
            ' text does not jump.
            lblTCASred.Opacity = 0
            Анимация.From = lblTCAS.Opacity
            Анимация.To = 1
            Анимация.AutoReverse = False
            Анимация.RepeatBehavior = New RepeatBehavior(1)
            lblTCAS.BeginAnimation(OpacityProperty, Анимация)
            Анимация_уже_запущена = False
        End If
    End Sub

#Region " Обработка кнопок диапазона: 1nm, 10 nm, 20 nm, 40 nm "

    ''' <summary>
    ''' Restores the default colour (RGB 212,219,240) on all four range labels; every range handler
    ''' calls it before highlighting its own label.
    ''' </summary>
    Public Sub Сброс_кнопок_range()
        onenm.Foreground = New SolidColorBrush(Color.FromRgb(212, 219, 240))
        tennm.Foreground = New SolidColorBrush(Color.FromRgb(212, 219, 240))
        tvennm.Foreground = New SolidColorBrush(Color.FromRgb(212, 219, 240))
        RangeFortyNm.Foreground = New SolidColorBrush(Color.FromRgb(212, 219, 240))
    End Sub

    ''' <summary>
    ''' Each fixed-range button sets the radius only when connected, but always updates the
    ''' highlight. Resetting first and then painting yellow leaves exactly one label highlighted.
    ''' </summary>
    Private Sub btn_1_nm(sender As Object, e As Input.MouseButtonEventArgs) Handles onenm.MouseDown
        If SimConnectInstance IsNot Nothing Then SimConnectInstance.Радиус_действия_TCAS_nm = 1

        Сброс_кнопок_range()
        onenm.Foreground = New SolidColorBrush(Colors.Yellow)
    End Sub

    Private Sub btn_10_nm(sender As Object, e As Input.MouseButtonEventArgs) Handles tennm.MouseDown
        If SimConnectInstance IsNot Nothing Then SimConnectInstance.Радиус_действия_TCAS_nm = 10

        Сброс_кнопок_range()
        tennm.Foreground = New SolidColorBrush(Colors.Yellow)
    End Sub

    Private Sub btn_20_nm(sender As Object, e As Input.MouseButtonEventArgs) Handles tvennm.MouseDown
        If SimConnectInstance IsNot Nothing Then SimConnectInstance.Радиус_действия_TCAS_nm = 20

        Сброс_кнопок_range()
        tvennm.Foreground = New SolidColorBrush(Colors.Yellow)
    End Sub

    Private Sub btn_40_nm(sender As Object, e As Input.MouseButtonEventArgs) Handles RangeFortyNm.MouseDown
        If SimConnectInstance IsNot Nothing Then SimConnectInstance.Радиус_действия_TCAS_nm = 40

        Сброс_кнопок_range()
        RangeFortyNm.Foreground = New SolidColorBrush(Colors.Yellow)
    End Sub

    ''' <summary>
    ''' Highlights a label only when the radius equals 1, 10, 20 or 40 exactly; any other radius
    ''' leaves all four labels in the default colour after a reset.
    ''' </summary>
    Public Sub Подсвечивание_кнопок_диапазона()
        Select Case SimConnectInstance.Радиус_действия_TCAS_nm
            Case 1
                onenm.Foreground = New SolidColorBrush(Colors.Yellow)
            Case 10
                tennm.Foreground = New SolidColorBrush(Colors.Yellow)
            Case 20
                tvennm.Foreground = New SolidColorBrush(Colors.Yellow)
            Case 40
                RangeFortyNm.Foreground = New SolidColorBrush(Colors.Yellow)
        End Select
    End Sub

    ''' <summary>
    ''' Steps down by 5 above 5 nm and by 1 from 5 to 2, so 10 gives 5 and 5 gives 4. From 1, and
    ''' from any value not matched above such as 0.5, it goes to 0.5, which is therefore the floor.
    ''' </summary>
    Private Sub btn_Range_minus(sender As Object, e As Input.MouseButtonEventArgs) Handles lblRangeDecr.MouseDown
        If SimConnectInstance Is Nothing Then Exit Sub

        Сброс_кнопок_range()

        'Обработка с учетом нижних и верхних лимитов
        Select Case SimConnectInstance.Радиус_действия_TCAS_nm
            Case Is > 5
                SimConnectInstance.Радиус_действия_TCAS_nm -= 5
            Case 2 To 5
                SimConnectInstance.Радиус_действия_TCAS_nm -= 1
            Case 1
                SimConnectInstance.Радиус_действия_TCAS_nm = 0.5
            Case Else
                SimConnectInstance.Радиус_действия_TCAS_nm = 0.5
        End Select

        Подсвечивание_кнопок_диапазона()

    End Sub

    ''' <summary>
    ''' Steps up from 0.5 to 1, by 1 from 1 to 4, and by 5 from 5 to 55. So 4 gives 5, 55 gives 60,
    ''' and any value not matched, including 60, becomes 60, the ceiling.
    ''' </summary>
    Private Sub btn_Range_plus(sender As Object, e As Input.MouseButtonEventArgs) Handles lblRangeIncr.MouseDown
        If SimConnectInstance Is Nothing Then Exit Sub

        Сброс_кнопок_range()
        'Обработка с учетом нижних и верхних лимитов
        Select Case SimConnectInstance.Радиус_действия_TCAS_nm
            Case 0.5
                SimConnectInstance.Радиус_действия_TCAS_nm = 1
            Case 1 To 4
                SimConnectInstance.Радиус_действия_TCAS_nm += 1
            Case 5 To 55
                SimConnectInstance.Радиус_действия_TCAS_nm += 5
            Case Else
                SimConnectInstance.Радиус_действия_TCAS_nm = 60
        End Select
        Подсвечивание_кнопок_диапазона()
    End Sub

#End Region

#Region " Обработка кнопок Display Mode: 1, 2, 3, 4 "

    ''' <summary>
    ''' Same pattern as the range labels: the default colour on all four mode labels before the
    ''' chosen one is painted yellow.
    ''' </summary>
    Public Sub Сброс_кнопок_Displaymode()
        onemode.Foreground = New SolidColorBrush(Color.FromRgb(212, 219, 240))
        twomode.Foreground = New SolidColorBrush(Color.FromRgb(212, 219, 240))
        thremode.Foreground = New SolidColorBrush(Color.FromRgb(212, 219, 240))
        formode.Foreground = New SolidColorBrush(Color.FromRgb(212, 219, 240))
    End Sub

    Private Sub btn_info_mode_1(sender As Object, e As Input.MouseButtonEventArgs) Handles onemode.MouseDown
        If SimConnectInstance IsNot Nothing Then SimConnectInstance.Выбранный_режим_отображения_информации = 1

        Сброс_кнопок_Displaymode()
        onemode.Foreground = New SolidColorBrush(Colors.Yellow)
    End Sub

    Private Sub btn_info_mode_2(sender As Object, e As Input.MouseButtonEventArgs) Handles twomode.MouseDown
        If SimConnectInstance IsNot Nothing Then SimConnectInstance.Выбранный_режим_отображения_информации = 2

        Сброс_кнопок_Displaymode()
        twomode.Foreground = New SolidColorBrush(Colors.Yellow)
    End Sub

    Private Sub btn_info_mode_3(sender As Object, e As Input.MouseButtonEventArgs) Handles thremode.MouseDown
        If SimConnectInstance IsNot Nothing Then SimConnectInstance.Выбранный_режим_отображения_информации = 3

        Сброс_кнопок_Displaymode()
        thremode.Foreground = New SolidColorBrush(Colors.Yellow)
    End Sub

    Private Sub btn_info_mode_4(sender As Object, e As Input.MouseButtonEventArgs) Handles formode.MouseDown
        If SimConnectInstance IsNot Nothing Then SimConnectInstance.Выбранный_режим_отображения_информации = 4

        Сброс_кнопок_Displaymode()
        formode.Foreground = New SolidColorBrush(Colors.Yellow)
    End Sub

#End Region

#Region " Обработка кнопок переключения объектов трафика "

    ''' <summary>
    ''' Steps the selection back with wrap-around. With Traffic_count 3, index 0 goes to 2, then 1.
    ''' It exits early when there is no traffic, so the index never becomes -1 here.
    ''' </summary>
    Private Sub btn_select_before(sender As Object, e As Input.MouseButtonEventArgs) Handles selbew.MouseDown

        If SimConnectInstance Is Nothing Then Exit Sub
        If SimConnectInstance.Traffic_count = 0 Then Exit Sub 'Если в радиусе нет ни одного самолета-трафика

        'Обработка с учетом верхних и нижних лимитов
        If SimConnectInstance.Выбранный_объект_трафика = 0 Then
            SimConnectInstance.Выбранный_объект_трафика = SimConnectInstance.Traffic_count - 1
        Else
            SimConnectInstance.Выбранный_объект_трафика -= 1
        End If
        SimConnectInstance.Рисование_объекта_трафика(SimConnectInstance.Выбранный_объект_трафика)
    End Sub

    ''' <summary>
    ''' Forward stepping with wrap-around: with Traffic_count 3, index 2 goes to 0. The selected
    ''' aircraft is redrawn after each step.
    ''' </summary>
    Private Sub btn_select_next(sender As Object, e As Input.MouseButtonEventArgs) Handles selnext.MouseDown

        If SimConnectInstance Is Nothing Then Exit Sub
        If SimConnectInstance.Traffic_count = 0 Then Exit Sub 'Если в радиусе нет ни одного самолета-трафика

        'Обработка с учетом верхних и нижних лимитов
        If SimConnectInstance.Выбранный_объект_трафика = SimConnectInstance.Traffic_count - 1 Then
            SimConnectInstance.Выбранный_объект_трафика = 0
        Else
            SimConnectInstance.Выбранный_объект_трафика += 1
        End If
        SimConnectInstance.Рисование_объекта_трафика(SimConnectInstance.Выбранный_объект_трафика)
    End Sub

    ''' <summary>
    ''' The index comes from the cell name, so "Traffic_7" selects 7. Val gives 0 for a name without
    ''' a number. There is no connection check here, unlike the arrow handlers.
    ''' </summary>
    Public Sub Обработчик_клик_на_объект_Трафика(На_кого_нажали As Object, e As RoutedEventArgs)

        'В имени ячейки указан номер по порядку
        Dim Номер As Integer = Val(На_кого_нажали.Name.Replace("Traffic_", ""))

        SimConnectInstance.Выбранный_объект_трафика = Номер
        SimConnectInstance.Рисование_объекта_трафика(SimConnectInstance.Выбранный_объект_трафика)
    End Sub

#End Region

#Region " Обработка яркости и прозрачности "

    ''' <summary>
    ''' Keeps files from the TEXTURES folder of the current directory whose extension matches one of
    ''' the listed spellings exactly and whose size is over 5120 bytes. Mixed-case extensions such
    ''' as ".Png" are skipped. Stored paths keep the TEXTURES prefix.
    ''' </summary>
    Private Sub Изображения_в_папке()
        For Each Элемент In System.IO.Directory.GetFiles("TEXTURES")
            If System.IO.Path.GetExtension(Элемент) <> ".BMP" And System.IO.Path.GetExtension(Элемент) _
               <> ".bmp" And System.IO.Path.GetExtension(Элемент) _
               <> ".jpg" And System.IO.Path.GetExtension(Элемент) _
               <> ".JPG" And System.IO.Path.GetExtension(Элемент) _
               <> ".jpeg" And System.IO.Path.GetExtension(Элемент) _
               <> ".JPEG" And System.IO.Path.GetExtension(Элемент) _
               <> ".png" And System.IO.Path.GetExtension(Элемент) _
               <> ".PNG" Then Continue For
            'Добавляем файл в список только если он больше 5 КБайт сложного содержимого (отсекаем глюки т.е. почти пустые картинки)
            If New System.IO.FileInfo(Элемент).Length > 5120 Then
                Изображения(Число_изображений_в_папке) = Элемент
                Число_изображений_в_папке += 1
            End If
        Next
    End Sub

    ''' <summary>
    ''' Wraps forward: with 4 images, index 3 goes to 0. With no images the index stays 0. The save
    ''' button is revealed because the chosen texture now differs from the saved one.
    ''' </summary>
    Private Sub cmdNextBG(sender As Object, e As Input.MouseButtonEventArgs)

        If Индекс_выбранного_изображения < Число_изображений_в_папке - 1 Then
            Индекс_выбранного_изображения += 1
        Else
            Индекс_выбранного_изображения = 0
        End If
        Изменение_текстуры()
        btnSaveSettings.Visibility = Windows.Visibility.Visible

    End Sub

    ''' <summary>
    ''' Wraps backward: with 4 images, index 0 goes to 3. With no images the index becomes -1, but
    ''' Изменение_текстуры then takes its empty branch and never reads the array.
    ''' </summary>
    Private Sub cmdBackBG(sender As Object, e As Input.MouseButtonEventArgs)

        If Индекс_выбранного_изображения > 0 Then
            Индекс_выбранного_изображения -= 1
        Else
            Индекс_выбранного_изображения = Число_изображений_в_папке - 1
        End If
        Изменение_текстуры()
        btnSaveSettings.Visibility = Windows.Visibility.Visible

    End Sub

    Public Sub Изменение_текстуры()

        ' With images, shows the one-based position as "2/4" and the file name without extension.
        ' It then loads the file only if it still exists on disk, so a missing file leaves the
        ' previous texture in place.
        If Число_изображений_в_папке > 0 Then

            TextureNum.Text = Индекс_выбранного_изображения + 1 & "/" & Число_изображений_в_папке
            BGName.Text = System.IO.Path.GetFileNameWithoutExtension(Изображения(Индекс_выбранного_изображения))

            'Полный путь к файлу
            Dim Текст_пути As String = StartUpPath + Изображения(Индекс_выбранного_изображения)
            'Проверка наличия файла действительно в папке (вдруг, его удалили только что)
            If IO.File.Exists(Текст_пути) Then
                'Показ изображения
                Основная_текстура.Fill = New ImageBrush(New Imaging.BitmapImage(New Uri(Текст_пути)))
            End If
        Else
            ' With no images the counter and name fields show a placeholder instead of indexing
            ' the array.
            TextureNum.Text = "0"
            BGName.Text = "No images"
        End If
    End Sub

    ''' <summary>
    ''' A higher slider value lowers the opacity of the darkening overlays. At 30 the main rectangle
    ''' gets 0.5 and the two smaller overlays get 0.2.
    ''' </summary>
    Private Sub SliderBrightValueChanged(sender As Object, e As RoutedPropertyChangedEventArgs(Of Double)) Handles SliderBright.ValueChanged
        'Прозрачность фона
        RectangleBright.Opacity = 0.8 - SliderBright.Value / 100
        SlThrotBrigh.Opacity = 0.5 - SliderBright.Value / 100
        КолесоBright.Opacity = 0.5 - SliderBright.Value / 100
    End Sub

    ''' <summary>
    ''' Adds 0.2 to the scaled value, so a value of 0 still leaves the window at 0.2 opacity and 80
    ''' gives full opacity.
    ''' </summary>
    Private Sub SliderOpacityValueChanged(sender As Object, e As RoutedPropertyChangedEventArgs(Of Double)) Handles SliderOpacity.ValueChanged
        'Прозрачность окна панели
        Window.Opacity = SliderOpacity.Value / 100 + 0.2
    End Sub

#End Region

#Region " Обработка ввода клавиатурных команд "

    'Процедура рисования кнопки клавиши
    Public Sub Рисование_кнопки_клавиши(ByVal Текст As String)

        ' Builds a small bordered key cap holding the text and appends it to the hotkey panel.
        ' Clicking any cap switches the panel into edit mode.
        Dim Граница As Controls.Border = New Controls.Border
        Граница.Padding = New Thickness(3, 0, 3, 0)
        Граница.BorderBrush = New SolidColorBrush(Colors.White)
        Граница.BorderThickness = New Thickness(1)
        Граница.CornerRadius = New CornerRadius(2)
        Граница.Cursor = Cursors.Hand
        Отображение_сочетания_клавиш.Children.Add(Граница)

        Dim Надпись As New Controls.TextBlock
        Надпись.Text = Текст
        Надпись.FontSize = 8
        Граница.Child = Надпись

        Граница.AddHandler(MouseLeftButtonDownEvent, New Input.MouseButtonEventHandler(AddressOf Обработчик_Смена_сочетания_клавиш))
    End Sub

    'Процедура обработки нажатия кнопки мышки на сочетание клавиш
    Private Sub Обработчик_Смена_сочетания_клавиш(sender As Object, e As Input.MouseButtonEventArgs)
        ' Removes all key caps so the panel holds only the input box while a new combination is
        ' entered.
        If Отображение_сочетания_клавиш.Children.Count > 0 Then Отображение_сочетания_клавиш.Children.Clear()

        ' PreviewKeyDown is used so key presses are seen before the TextBox handles them itself,
        ' and KeyUp is tracked separately. Focus makes keystrokes go straight to the box.
        Dim Окно_ввода As New Controls.TextBox
        Окно_ввода.Width = 120
        Окно_ввода.Background = New SolidColorBrush(Colors.Black)
        Отображение_сочетания_клавиш.Children.Add(Окно_ввода)

        Окно_ввода.AddHandler(PreviewKeyDownEvent, New Input.KeyEventHandler(AddressOf Обработчик_ввода_клавиш_в_TextBox1))
        Окно_ввода.AddHandler(KeyUpEvent, New Input.KeyEventHandler(AddressOf Обработчик_отпускания_клавиш_в_TextBox1))
        Окно_ввода.Focus()
        Пользователь_меняет_сочетание_клавиш = True

    End Sub

    ''' <summary>
    ''' Set to True when a hotkey edit begins.
    ''' </summary>
    Private Пользователь_меняет_сочетание_клавиш As Boolean

#End Region

End Class
