' Runs the control panel of the main window. Menu clicks switch between screens. The trim wheel,
' the reverse button and the neutral button change their own look and send commands through
' SimConnectInstance when it exists. Читаем_ARPT_RWY builds the airport runway table: it reads the
' airport's runway lines into the shared Runways array and derives two points per runway. It then
' matches each point to a nearby beacon from the beacon file and draws everything into
' Таблица_полос as fixed-width labels. The file paths used by that lookup are set in
' Window_loaded, so a lookup before the window has loaded finds no file.
Imports System.IO
Imports System.Windows
Imports System.Windows.Controls
Imports System.Windows.Input
Imports System.Windows.Media
Imports System.Windows.Shapes

Partial Public Class MainWindow
    Inherits Window

    ''' <summary>
    ''' True while the reverse button shows its engaged look. The two effect methods below set it,
    ''' and the click handler reads it to decide which way to toggle.
    ''' </summary>
    Public Реверс_включен As Boolean

    ''' <summary>
    ''' One shadow object per button. The effect methods change the properties of these same
    ''' instances instead of creating new effects.
    ''' </summary>
    Dim Button_Revers_shadow = New Effects.DropShadowEffect, Button_Neutral_shadow = New Effects.DropShadowEffect
    Public Runway_Count As Integer 'общее количество полос в выбранном аэропорту
    Public файл_ARPT_DATA As String
    ''' <summary>
    ''' Declared without a type, so it holds an Object, which is why the reader converts it with
    ''' CStr before opening.
    ''' </summary>
    Dim файл_NDB_DATA

    ''' <summary>
    ''' StartUpPath is joined directly to the file name, so it must already end with a path
    ''' separator for the files to be found in that folder.
    ''' </summary>
    Private Sub Window_loaded(sender As Object, e As RoutedEventArgs)
        файл_ARPT_DATA = StartUpPath & "ARPT_DATA.txt"
        файл_NDB_DATA = StartUpPath & "NDB_DATA.txt"
    End Sub
    ''' <summary>
    ''' Rows 0 to 50, one per runway. Columns: 0 name, 1 ILS frequency, 2 course, 3 length in
    ''' metres, 4 and 5 the runway's converted coordinates, 6 and 7 the first derived point, 8 and 9
    ''' the second derived point, 10 and 11 the beacon text shown as NDB1 and NDB2.
    ''' </summary>
    Dim Runways(50, 11) As String ' все данные Dim 50 Runways, 
    ''' <summary>
    ''' Reset to 0 on every table load, so clickable cell names restart from ILS_0 each time.
    ''' </summary>
    Dim Уникальность_ячейки As Integer 'через эту переменную отдельным событиям присваиваются уникальные имена, это нужно для определения кто вызвал событие

#Region "Пункты меню VB, ARPT, TCAS, Settings"
    Private Sub btnSETTINGSclick(sender As Object, e As MouseButtonEventArgs)
        Сброс_выбора_экрана()
        ЭкранSETTINGS.Visibility = Visibility.Visible
        lblSETTINGS.Foreground = New SolidColorBrush(Colors.White)
    End Sub
    Private Sub btnABOUTclick(sender As Object, e As MouseButtonEventArgs)
        Сброс_выбора_экрана()
        ЭкранABOUT.Visibility = Visibility.Visible
        lblABOUT.Foreground = New SolidColorBrush(Colors.White)
    End Sub
    ''' <summary>
    ''' Collapses the six screens and sets the five menu labels to the inactive colour. Each menu
    ''' handler then shows one screen and turns its label white.
    ''' </summary>
    Public Sub Сброс_выбора_экрана()
        ЭкранINDICATORS.Visibility = Visibility.Collapsed
        ЭкранVT.Visibility = Visibility.Collapsed
        ЭкранAPTINFO.Visibility = Visibility.Collapsed
        ЭкранTCAS.Visibility = Visibility.Collapsed
        ЭкранSETTINGS.Visibility = Visibility.Collapsed
        ЭкранABOUT.Visibility = Visibility.Collapsed

        lblINDICATORS.Foreground = New SolidColorBrush(Color.FromRgb(156, 167, 201))
        lblVT.Foreground = New SolidColorBrush(Color.FromRgb(156, 167, 201))
        lblTCAS.Foreground = New SolidColorBrush(Color.FromRgb(156, 167, 201))
        lblSETTINGS.Foreground = New SolidColorBrush(Color.FromRgb(156, 167, 201))
        lblABOUT.Foreground = New SolidColorBrush(Color.FromRgb(156, 167, 201))
    End Sub
#End Region

#Region "Колесо триммера"

    Private Sub TrimMouseWheel(sender As Object, e As MouseWheelEventArgs) Handles Вращение_колеса_вверх.MouseWheel, Вращение_колеса_вниз.MouseWheel
        If e.Delta > 0 Then
            ' Upward steps stop once the label reads -98 or lower. Each step moves the wheel image
            ' 2.1 units up and passes the raw wheel delta, not a fixed step, to the simulator.
            If Val(lblTrim.Text) > -98 Then
                Колесо_триммера.RenderTransform = New TranslateTransform(0, Колесо_триммера.RenderTransform.Value.OffsetY - 2.1)
                If SimConnectInstance IsNot Nothing Then SimConnectInstance.SetTrimValue(e.Delta)
            End If
        Else
            ' Downward steps are allowed up to a label value of 99. Each one moves the image 2.1
            ' units down.
            If Val(lblTrim.Text) <= 99 Then
                Колесо_триммера.RenderTransform = New TranslateTransform(0, Колесо_триммера.RenderTransform.Value.OffsetY + 2.1)
                If SimConnectInstance IsNot Nothing Then SimConnectInstance.SetTrimValue(e.Delta)
            End If
        End If
    End Sub

    Private Sub Wheel_Roll_Up(sender As Object, e As RoutedEventArgs) Handles Вращение_колеса_вверх.Click
        If Val(lblTrim.Text) > -98 Then
            Колесо_триммера.RenderTransform = New TranslateTransform(0, Колесо_триммера.RenderTransform.Value.OffsetY - 2.1)
            ' Button steps send a fixed 5 or -5 instead of a wheel delta.
            If SimConnectInstance IsNot Nothing Then SimConnectInstance.SetTrimValue(5)
        End If
    End Sub
    Private Sub Wheel_Roll_Down(sender As Object, e As RoutedEventArgs) Handles Вращение_колеса_вниз.Click
        If Val(lblTrim.Text) <= 99 Then
            Колесо_триммера.RenderTransform = New TranslateTransform(0, Колесо_триммера.RenderTransform.Value.OffsetY + 2.1)
            If SimConnectInstance IsNot Nothing Then SimConnectInstance.SetTrimValue(-5)
        End If
    End Sub

#End Region

#Region "Кнопка Реверса"
    Private Sub Реверс_клик(sender As Object, e As MouseButtonEventArgs) Handles Кнопка_Реверс.MouseDown
        ' Toggles: an engaged button is released and the simulator throttle is sent 0. Otherwise
        ' the button is engaged and reverse is applied.
        If Реверс_включен Then
            Эффект_отключения_кнопки_реверса()
            If SimConnectInstance IsNot Nothing Then SimConnectInstance.SetSliderThrottleValue(0)
        Else
            Эффект_включения_кнопки_реверса()
            ' Forward thrust on the label first pulls the slider back to zero, then the simulator
            ' receives -25.
            If Val(lblThrottle.Text) > 0 Then MainWindowInstance.ThrottleSlider.Value = 0
            If SimConnectInstance IsNot Nothing Then SimConnectInstance.SetSliderThrottleValue(-25)
        End If
    End Sub
    ''' <summary>
    ''' Changes only the flag and the look, with no simulator call, so it can restore the released
    ''' state without sending a command.
    ''' </summary>
    Public Sub Эффект_отключения_кнопки_реверса()
        Реверс_включен = False
        Canvas.SetLeft(Rect_Revers, 1)
        Canvas.SetTop(Rect_Revers, 1)
        Rect_Revers.Width = 43
        Rect_Revers.Height = 24
        Rect_Revers.Fill = New SolidColorBrush(Colors.Black)
        TextBlock_Revers.Foreground = New SolidColorBrush(Colors.Black)
        Button_Revers_shadow.ShadowDepth = 8
        Button_Revers_shadow.Color = Colors.Black
        Button_Revers_shadow.BlurRadius = 5
    End Sub
    ''' <summary>
    ''' Pressed look: the rectangle shrinks by one unit on each side and the shadow becomes a red
    ''' glow with no offset.
    ''' </summary>
    Public Sub Эффект_включения_кнопки_реверса()
        Реверс_включен = True
        Rect_Revers.Fill = New SolidColorBrush(Color.FromRgb(201, 5, 5))
        Canvas.SetLeft(Rect_Revers, 2)
        Canvas.SetTop(Rect_Revers, 2)
        Rect_Revers.Width = 41
        Rect_Revers.Height = 21
        TextBlock_Revers.Foreground = New SolidColorBrush(Colors.Red)

        Button_Revers_shadow.ShadowDepth = 0
        Button_Revers_shadow.Color = Colors.Red
        Button_Revers_shadow.BlurRadius = 30
    End Sub
#End Region

#Region "Кнопка Средний газ Нейтраль, Стабилизатор в нейтраль"
    ''' <summary>
    ''' Pressing shows the green pressed look, moves the trim wheel image back to its starting
    ''' offset and asks the simulator for neutral trim. Releasing only restores the look.
    ''' </summary>
    Private Sub Нейтраль_MouseDown(sender As Object, e As MouseButtonEventArgs) Handles Кнопка_Neutral.MouseDown
        Canvas.SetLeft(Rect_neutral, 2)
        Canvas.SetTop(Rect_neutral, 2)
        Rect_neutral.Width = 41
        Rect_neutral.Height = 21
        Rect_neutral.Fill = New SolidColorBrush(Color.FromRgb(49, 189, 18))
        TextBlock_neutral.Foreground = New SolidColorBrush(Colors.Lime)
        Button_Neutral_shadow.ShadowDepth = 0
        Button_Neutral_shadow.Color = Colors.Lime
        Button_Neutral_shadow.BlurRadius = 30
        'Обнуляем триммер
        Колесо_триммера.RenderTransform = New TranslateTransform(0, 0)
        If SimConnectInstance IsNot Nothing Then SimConnectInstance.SetTrimNeutral()
    End Sub
    Private Sub Нейтраль_MouseUp(sender As Object, e As MouseButtonEventArgs) Handles Кнопка_Neutral.MouseUp
        Canvas.SetLeft(Rect_neutral, 1)
        Canvas.SetTop(Rect_neutral, 1)
        Rect_neutral.Width = 43
        Rect_neutral.Height = 24
        Rect_neutral.Fill = New SolidColorBrush(Colors.Black)
        TextBlock_neutral.Foreground = New SolidColorBrush(Colors.Black)

        Button_Neutral_shadow.ShadowDepth = 8
        Button_Neutral_shadow.Color = Colors.Black
        Button_Neutral_shadow.BlurRadius = 5
    End Sub
#End Region

    ''' <summary>
    ''' Example: 250 gives 70. For 90, 90-180 = -90, plus 360 gives 270. For 0 the result is 180.
    ''' </summary>
    Public Function Обратный_курс(Курс As Integer) As Integer
        Обратный_курс = Курс - 180
        If Обратный_курс < 0 Then Обратный_курс += 360
    End Function

#Region "Чтение данных полос из файла Runways_Database"
    ''' <summary>
    ''' Each call clears the table, the counters and Runways, so the previous airport leaves nothing
    ''' behind.
    ''' </summary>
    Public Sub Читаем_ARPT_RWY(ICAO As String)

        Таблица_полос.Children.Clear()
        Runway_Count = 0
        Уникальность_ячейки = 0
        Array.Clear(Runways, 0, Runways.Length) 'чистим сохраненную таблицу полос

        Dim Unparsed_Runway As String
        Dim Runway_found As Boolean
        Dim In_airport_block As Boolean = False
        Dim apt_name As String

        ' Airport file format as used here: an AP;code;name line followed directly by RW; lines
        ' for that airport.
        If File.Exists(файл_ARPT_DATA) Then
            Dim sr As New StreamReader(файл_ARPT_DATA)
            Do While sr.Peek() <> -1
                Unparsed_Runway = sr.ReadLine()
                ' Only the airport line whose code is exactly the given text starts a block.
                If Unparsed_Runway.StartsWith("AP;" & ICAO & ";") Then
                    In_airport_block = True
                    ' The locality name is field 2 of the AP line, trimmed.
                    apt_name = Trim(Unparsed_Runway.Split(";")(2))
                    ' Reads the next line at once, so the first RW line under the AP line is
                    ' handled in this same pass of the loop.
                    Unparsed_Runway = sr.ReadLine()
                End If
                If In_airport_block = True Then
                    If Unparsed_Runway.StartsWith("RW;") Then
                        Dim Runway_fields() = Unparsed_Runway.Split(";")
                        Runways(Runway_Count, 0) = Runway_fields(1) 'Runway_Name руснвей номер например 25 или 06 
                        ' Field 5 divided by 100, for example 10990 becomes 109.9. A field of 0
                        ' gives "0" here.
                        Runways(Runway_Count, 1) = Runway_fields(5) / 100 'Runway_ILS ильске
                        Runways(Runway_Count, 2) = Runway_fields(6) 'Runway_Course
                        ' Field 8 times 0.3048, rounded by CInt. For example, 8000 gives 2438.4,
                        ' stored as 2438.
                        Runways(Runway_Count, 3) = CInt(Runway_fields(8) * 0.3048) 'Runway_Lenght
                        Runways(Runway_Count, 4) = SimConnectInstance.градусы_в_радианы(Val(Runway_fields(2)))
                        Runways(Runway_Count, 5) = SimConnectInstance.градусы_в_радианы(Val(Runway_fields(3)))
                        ' Both derived points start from columns 4 and 5 and use the reverse of
                        ' the runway course. The first point passes 1 as the last argument and the
                        ' second passes 4.
                        Runways(Runway_Count, 6) = SimConnectInstance.широтa2(Runways(Runway_Count, 4), Обратный_курс(Runways(Runway_Count, 2)), 1)
                        Runways(Runway_Count, 7) = SimConnectInstance.долготa2(Runways(Runway_Count, 5), Runways(Runway_Count, 4), Runways(Runway_Count, 6), Обратный_курс(Runways(Runway_Count, 2)), 1)
                        Runways(Runway_Count, 8) = SimConnectInstance.широтa2(Runways(Runway_Count, 4), Обратный_курс(Runways(Runway_Count, 2)), 4)
                        Runways(Runway_Count, 9) = SimConnectInstance.долготa2(Runways(Runway_Count, 5), Runways(Runway_Count, 4), Runways(Runway_Count, 6), Обратный_курс(Runways(Runway_Count, 2)), 4)
                        Runway_Count += 1
                        Runway_found = True
                    Else
                        ' Any line that is not RW ends the block, so only the RW lines directly
                        ' after the matching AP line are taken.
                        In_airport_block = False
                    End If 'termination If startswith rw;
                End If 'termination If In_airport_block = True then
            Loop
            sr.Close()
        End If

#Region "Поиск двух ближайших радиомаяков"
        ' Keeps only beacon lines whose first two characters equal the first two of the airport
        ' code. For example, code ABCD keeps lines beginning AB. Fields 1 to 4 are name, frequency
        ' and the two coordinates.
        If File.Exists(файл_NDB_DATA) Then

            Dim Прочтённый_NDB As New StreamReader(CStr(файл_NDB_DATA)) 'файл открыт как read only
            Dim Unparsed_Line As String
            ' Counts the beacons loaded, and so the rows of NDB in use.
            Dim ТЕКУЩИЙ_КАНАТ As Integer
            Dim NDB(,) As String
            ReDim NDB(500, 4) 'количество строк, количество столбцов
            Do While Прочтённый_NDB.Peek() <> -1
                Unparsed_Line = Прочтённый_NDB.ReadLine()
                If Strings.Left(Unparsed_Line, 2) = Strings.Left(ICAO, 2) Then
                    Dim NDB_Ids() = Unparsed_Line.Split(";")
                    NDB(ТЕКУЩИЙ_КАНАТ, 0) = NDB_Ids(1) 'NDB_Name
                    NDB(ТЕКУЩИЙ_КАНАТ, 1) = NDB_Ids(2) 'NDB_Freq
                    NDB(ТЕКУЩИЙ_КАНАТ, 2) = SimConnectInstance.градусы_в_радианы(Val(NDB_Ids(3)))
                    NDB(ТЕКУЩИЙ_КАНАТ, 3) = SimConnectInstance.градусы_в_радианы(Val(NDB_Ids(4)))
                    ТЕКУЩИЙ_КАНАТ += 1
                End If
            Loop : Прочтённый_NDB.Close()
            Dim Кандидаты(,) As String
            ' Holds up to five candidate rows with the same four columns as NDB.
            ReDim Кандидаты(4, 4)
            Dim Количество_кандидатов As Integer

            ' For each runway, candidates are beacons whose Дистанция from the first derived point
            ' (columns 6 and 7) is at most 1.2.
            For a = 0 To Runway_Count - 1
                Количество_кандидатов = 0
                ' Array.Clear counts a two-dimensional array in row order, so this clears row 0,
                ' columns 0 to 3. Those are the cells read when there is at most one candidate.
                Array.Clear(Кандидаты, 0, 4)
                For INDEX = 0 To ТЕКУЩИЙ_КАНАТ - 1
                    If SimConnectInstance.Дистанция(NDB(INDEX, 2), NDB(INDEX, 3), Runways(a, 6), Runways(a, 7)) <= 1.2 Then
                        Кандидаты(Количество_кандидатов, 0) = NDB(INDEX, 0)
                        Кандидаты(Количество_кандидатов, 1) = NDB(INDEX, 1)
                        Кандидаты(Количество_кандидатов, 2) = NDB(INDEX, 2)
                        Кандидаты(Количество_кандидатов, 3) = NDB(INDEX, 3)
                        Количество_кандидатов += 1
                    End If
                Next

                ' With several candidates, the one whose Дистанция to the runway coordinates is
                ' smallest and not above 6.0 wins. Because of <=, a tie goes to the later
                ' candidate.
                If Количество_кандидатов > 1 Then
                    Dim дистанция = 6.0
                    Dim найболее_далекая As Integer
                    For Кандидат = 0 To Количество_кандидатов - 1
                        If SimConnectInstance.Дистанция(Кандидаты(Кандидат, 2), Кандидаты(Кандидат, 3), Runways(a, 4), Runways(a, 5)) <= дистанция Then
                            дистанция = SimConnectInstance.Дистанция(Кандидаты(Кандидат, 2), Кандидаты(Кандидат, 3), Runways(a, 4), Runways(a, 5))
                            найболее_далекая = Кандидат
                        End If
                    Next
                    ' Cell text is frequency, four spaces, then name. For example, frequency 385
                    ' and name XY give "385    XY".
                    Runways(a, 10) = Кандидаты(найболее_далекая, 1) & "    " & Кандидаты(найболее_далекая, 0)
                Else
                    ' With exactly one candidate, it is row 0; with none, row 0 is empty and so is the cell.
                    Runways(a, 10) = Кандидаты(0, 1) & "    " & Кандидаты(0, 0)
                End If
            Next

            Количество_кандидатов = 0

            ' Same search for the second derived point (columns 8 and 9), with the result going to
            ' column 11.
            For a = 0 To Runway_Count - 1
                Количество_кандидатов = 0
                Array.Clear(Кандидаты, 0, 4)
                For INDEX = 0 To ТЕКУЩИЙ_КАНАТ - 1
                    If SimConnectInstance.Дистанция(NDB(INDEX, 2), NDB(INDEX, 3), Runways(a, 8), Runways(a, 9)) <= 1.2 Then
                        Кандидаты(Количество_кандидатов, 0) = NDB(INDEX, 0)
                        Кандидаты(Количество_кандидатов, 1) = NDB(INDEX, 1)
                        Кандидаты(Количество_кандидатов, 2) = NDB(INDEX, 2)
                        Кандидаты(Количество_кандидатов, 3) = NDB(INDEX, 3)
                        Количество_кандидатов += 1
                    End If
                Next

                If Количество_кандидатов > 1 Then
                    Dim дистанция = 6.0
                    Dim найболее_далекая As Integer
                    For Кандидат = 0 To Количество_кандидатов - 1
                        If SimConnectInstance.Дистанция(Кандидаты(Кандидат, 2), Кандидаты(Кандидат, 3), Runways(a, 4), Runways(a, 5)) <= дистанция Then
                            дистанция = SimConnectInstance.Дистанция(Кандидаты(Кандидат, 2), Кандидаты(Кандидат, 3), Runways(a, 4), Runways(a, 5))
                            найболее_далекая = Кандидат
                        End If
                    Next
                    Runways(a, 11) = Кандидаты(найболее_далекая, 1) & "    " & Кандидаты(найболее_далекая, 0)
                Else
                    Runways(a, 11) = Кандидаты(0, 1) & "    " & Кандидаты(0, 0)
                End If
            Next

        End If 'termination If File.Exists("NDB")
#End Region

        ' The destination text changes even when the airport is not found.
        TextBlock_Destination.Text = ICAO

        ' Header widths 25, 50, 60, 60, 40 and 55 add up to 290, the width of the locality cell.
        ' Each runway row below uses the same widths, so its cells line up under the headers.
        If Runway_found = True Then

            Ячейка(290, "Locality:  " & apt_name)
            Ячейка_шапки(25, "Rw")
            Ячейка_шапки(50, "ILS Freq")
            Ячейка_шапки(60, "NDB1")
            Ячейка_шапки(60, "NDB2")
            Ячейка_шапки(40, "Course")
            Ячейка_шапки(55, "Lenght, m")

            ' Only the ILS and the two beacon cells use the overload that makes cells clickable.
            ' The name, course and length cells are plain.
            For из = 0 To Runway_Count - 1

                Ячейка(25, Runways(из, 0))

                If Runways(из, 1) = "0" Then Runways(из, 1) = "" 'для полос без инструментального подхода, ILS Freq оставляем пустым
                Ячейка(50, Runways(из, 1), "ILS")

                Ячейка(60, Runways(из, 10), "NDB1")
                Ячейка(60, Runways(из, 11), "NDB2")

                Ячейка(40, Runways(из, 2) & "°")
                Ячейка(55, Runways(из, 3))
            Next

        Else
            Ячейка(290, "AIRPORT DATA NOT FOUND")
        End If

    End Sub

    ''' <summary>
    ''' Header cell: same borders and padding as a data cell, plus a dark blue background.
    ''' </summary>
    Public Sub Ячейка_шапки(Ширина As Integer, Текст As String)
        Dim l As New Label
        l.Foreground = New SolidColorBrush(Colors.White)
        l.Background = New SolidColorBrush(Color.FromRgb(32, 52, 118))
        l.FontSize = 9
        l.BorderBrush = New SolidColorBrush(Color.FromRgb(117, 119, 141))
        l.BorderThickness = New Thickness(0, 0, 1, 1)
        l.Padding = New Thickness(0, 5, 0, 5)
        l.HorizontalContentAlignment = HorizontalAlignment.Center
        l.Width = Ширина
        l.Content = Текст
        Таблица_полос.Children.Add(l)
    End Sub

    Public Sub Ячейка(Ширина As Integer, Текст As String)
        Dim l As New Label
        l.Foreground = New SolidColorBrush(Colors.White)
        l.FontSize = 9
        l.BorderBrush = New SolidColorBrush(Color.FromRgb(117, 119, 141))
        l.BorderThickness = New Thickness(0, 0, 1, 1)
        l.Padding = New Thickness(0, 5, 0, 5)
        l.HorizontalContentAlignment = HorizontalAlignment.Center
        l.Width = Ширина
        l.Content = Текст
        Таблица_полос.Children.Add(l)
    End Sub

    ''' <summary>
    ''' Clickable cell named after its type and the running counter. For the first runway this gives
    ''' ILS_0, NDB1_1 and NDB2_2, and the second starts at ILS_3. The click handler can tell which
    ''' cell was pressed from that name.
    ''' </summary>
    Public Sub Ячейка(Ширина As Integer, Текст As String, Тип_маяка As String)
        Dim l As New Label
        l.Foreground = New SolidColorBrush(Colors.White)
        l.FontSize = 9
        l.BorderBrush = New SolidColorBrush(Color.FromRgb(117, 119, 141))
        l.BorderThickness = New Thickness(0, 0, 1, 1)
        l.Padding = New Thickness(0, 5, 0, 5)
        l.HorizontalContentAlignment = HorizontalAlignment.Center
        l.Width = Ширина
        l.Content = Текст
        l.Name = Тип_маяка & "_" & Уникальность_ячейки
        l.Cursor = Cursors.Hand
        AddHandler l.MouseLeftButtonDown, AddressOf Обработчик_ячейки_задания_частоты
        AddHandler l.MouseEnter, AddressOf Обработчик_наведения_мышки_на_ячейку
        AddHandler l.MouseLeave, AddressOf Обработчик_убирания_мышки_с_ячейки

        Таблица_полос.Children.Add(l)
        Уникальность_ячейки += 1
    End Sub
#End Region

#Region "Вывод таблицы ближайших к текущему аэропортов"
    ''' <summary>
    ''' Adds one left-aligned row to the same table. The airport code is shown joined to the
    ''' distance text and is also stored as the label's Name for the click handler to read.
    ''' </summary>
    Public Sub Ячейка_Ближайшие_аэропорты(ICAO As String, Distance As String)
        Dim l As New Label
        l.Foreground = New SolidColorBrush(Colors.White)
        l.FontSize = 9
        l.BorderBrush = New SolidColorBrush(Color.FromRgb(117, 119, 141))
        l.BorderThickness = New Thickness(0, 0, 1, 1)
        l.Padding = New Thickness(20, 5, 0, 5)
        l.HorizontalContentAlignment = HorizontalAlignment.Left
        l.Width = 145
        l.Content = ICAO & Distance
        l.Name = ICAO
        l.Cursor = Cursors.Hand
        Таблица_полос.Children.Add(l)

        AddHandler l.MouseDown, AddressOf Обработчик_ближайший_аэропорт
        AddHandler l.MouseEnter, AddressOf Обработчик_наведения_мышки_на_ячейку
        AddHandler l.MouseLeave, AddressOf Обработчик_убирания_мышки_с_ячейки

    End Sub

    ''' <summary>
    ''' Uses the clicked label's Name as the airport code and reloads the runway table for it. It
    ''' also shows the destination text and hides the search box and its label.
    ''' </summary>
    Public Sub Обработчик_ближайший_аэропорт(На_кого_нажали As Object, e As EventArgs)
        TextBlock_Destination.Visibility = Visibility.Visible
        ICAOTextBox.Visibility = Visibility.Collapsed
        lblFIND.Visibility = Visibility.Collapsed
        MainWindowInstance.Читаем_ARPT_RWY(На_кого_нажали.Name)
    End Sub
    ''' <summary>
    ''' Shared by every clickable cell; it colours the label under the mouse pink, and the leave
    ''' handler sets it back to white.
    ''' </summary>
    Public Sub Обработчик_наведения_мышки_на_ячейку(На_кого_нажали As Object, e As EventArgs)
        На_кого_нажали.Foreground = New SolidColorBrush(Color.FromRgb(251, 117, 233))
    End Sub
    Public Sub Обработчик_убирания_мышки_с_ячейки(На_кого_нажали As Object, e As EventArgs)
        На_кого_нажали.Foreground = New SolidColorBrush(Colors.White)
    End Sub

#End Region

End Class
