Imports System.IO
Imports System.Net
Imports System.Windows
Imports System.Windows.Input
Imports System.Windows.Media
Imports System.Windows.Media.Animation
Imports System.Windows.Shapes
Imports System.Windows.Threading
Imports Microsoft.Win32

Partial Public Class MainWindow
    Inherits Window

    ''' <summary>
    ''' Nothing is read unless Файл_настроек_корректный() passes, and Show() is only called at the
    ''' end of this branch. With no settings file, or one whose records 3 and 4 do not match this
    ''' user and machine, the constructor returns with the overlays still as the designer set them
    ''' and without calling Show().
    ''' </summary>
    Public Sub New()

        ' Этот вызов является обязательным для конструктора.
        InitializeComponent()

        ' Добавьте все инициализирующие действия после вызова InitializeComponent().
        MainWindowInstance = Me
        If Файл_настроек_корректный() Then
            ' Чтение параметров окна из файла настроек
            BlurBlock.Visibility = Visibility.Collapsed
            Блокировка.Visibility = Visibility.Collapsed

            ' File number 1 is shared by every settings read and write in the class, so each
            ' FileOpen must be closed before the next one with the same number. The record numbers
            ' and types read here must match those written in cmdSaveSettings and
            ' Сохранение_позиции_и_масштаба.
            FileOpen(1, Файл_настроек, OpenMode.Random, , , 154)
            ' Record 2 holds the owner name. Records 3 and 4 are the check values already read by
            ' Файл_настроек_корректный.
            FileGet(1, OwnerName.Text, 2)
            Dim temp_Left As Double
            Dim temp_Top As Double
            Dim temp_Width As Double
            Dim temp_Height As Double

            Dim temp_слайдера_яркости As Double
            Dim temp_слайдера_прозрачности As Double
            FileGet(1, temp_Left, 5)
            FileGet(1, temp_Top, 6)
            FileGet(1, temp_Width, 7)
            FileGet(1, temp_Height, 8) ' Высота окна
            FileGet(1, Индекс_выбранного_изображения, 9) ' Индекс картинки
            FileGet(1, temp_слайдера_яркости, 10)
            FileGet(1, temp_слайдера_прозрачности, 11)

            FileGet(1, Сохраненное_в_FHP_сочетание_клавиш, 12)
            FileClose(1)

            ' For a Double, Nothing is 0, so a stored 0 counts as "no value" and leaves the
            ' designer's position or size unchanged.
            If temp_Left <> Nothing Then
                Left = temp_Left
            End If
            If temp_Top <> Nothing Then
                Top = temp_Top
            End If
            If temp_Width <> Nothing Then
                Width = temp_Width
            End If
            If temp_Height <> Nothing Then
                Height = temp_Height
            End If

            ' A stored value of exactly 200 leaves the slider at its designer value. Any other
            ' value, including 0, is applied.
            If temp_слайдера_яркости <> 200 Then
                SliderBright.Value = temp_слайдера_яркости
            End If
            If temp_слайдера_прозрачности <> 200 Then
                SliderOpacity.Value = temp_слайдера_прозрачности
            End If

            ' Both shadow effects get the same opacity, blur and depth before being attached to
            ' their elements.
            Button_Revers_shadow.Opacity = 0.6
            Button_Revers_shadow.BlurRadius = 5
            Button_Revers_shadow.ShadowDepth = 8

            Button_Neutral_shadow.Opacity = 0.6
            Button_Neutral_shadow.BlurRadius = 5
            Button_Neutral_shadow.ShadowDepth = 8

            Кнопка_нейтраль_тень.Effect = Button_Neutral_shadow
            Кнопка_Реверс_тень.Effect = Button_Revers_shadow

            Изображения_в_папке()
            Изменение_текстуры()
            Визуализация_сочетания_клавиш(Сохраненное_в_FHP_сочетание_клавиш)
            ' From here on the order matters: the shortcut display needs
            ' Сохраненное_в_FHP_сочетание_клавиш from record 12. The simulator check may create
            ' the SimConnect window before the panel itself is shown.
            Version.Text = "Version " + assemblyVersion ' Запишем версию программы в верхний панел
            Проверка_запущен_ли_симулятор()
            Проверка_новой_версии()

            ' После окончания загружки отображаем пользователю окно
            ' Показываем окно
            Show()
        End If


    End Sub
#Region "ОПРЕДЕЛЯЕМ ПЕРЕМЕННЫЕ ОКОН"
    ''' <summary>
    ''' When this is True, the settings file is accepted only if its records 3 and 4 match the
    ''' current user and machine.
    ''' </summary>
    Private Const Использовать_защиту As Boolean = True
    Private ReadOnly Имя_пользователя As String = Environment.UserName
    Private ReadOnly Имя_компьютера As String = Environment.MachineName
    Private ReadOnly assemblyVersion As String = My.Application.Info.Version.ToString
    ''' <summary>
    ''' The function returns False when the file does not exist. The constructor therefore treats a
    ''' first run the same as a file that fails the check.
    ''' </summary>
    Public Function Файл_настроек_корректный() As Boolean
        If File.Exists(Файл_настроек) Then
            Dim content_Токен_Защиты As String
            Dim content_Имя_Компьютера As String
            FileOpen(1, Файл_настроек, OpenMode.Random, , , 154)

            FileGet(1, content_Токен_Защиты, 3)
            FileGet(1, content_Имя_Компьютера, 4)

            FileClose(1)

            If Использовать_защиту Then
                ' Each side reads as (a = b) = True, so both stored values must equal the shifted
                ' forms of the current names. A file copied to another user account or machine
                ' fails the check.
                If content_Токен_Защиты = Шифрование_строки(Имя_пользователя) = True And content_Имя_Компьютера = Шифрование_строки(Имя_компьютера) = True Then
                    ' Ок, проверка пройдена
                    Файл_настроек_корректный = True
                Else
                    ' Нет, проверка НЕ пройдена
                    Файл_настроек_корректный = False

                End If
            Else
                ' Переключатель защиты стоит на "Не использовать", отключаем проверку
                Файл_настроек_корректный = True
            End If
        Else
            ' Файла настроек еще не было, это первый запуск, пропускаем проверку
            Файл_настроек_корректный = False
        End If
    End Function
    ''' <summary>
    ''' Each character's code is raised by one, e.g. "abc" becomes "bcd". An empty string gives an
    ''' empty result.
    ''' </summary>
    Function Шифрование_строки(ByVal Строка As String) As String
        Dim NewStroka As String = ""
        Dim NewChar As Char
        For i As Integer = 0 To Len(Строка) - 1
            NewChar = ChrW(AscW(Строка(i)) + 1)
            NewStroka += NewChar
        Next
        Шифрование_строки = NewStroka
    End Function
#End Region
    ''' <summary>
    ''' Уже_спрашивали stops the launch prompt from being shown again once the user has answered or
    ''' dismissed it. Симулятор_запущен stops the waiting timer from checking again once a running
    ''' simulator has been found.
    ''' </summary>
    Private Уже_спрашивали As Boolean
    Private Симулятор_запущен As Boolean
    Public Sub Проверка_запущен_ли_симулятор()
        Dim Процессы_симулятора As Process() = Process.GetProcessesByName("FlightSimulator")
        ' Detection goes only by process name. When a match is found, a SimConnect window is
        ' created and a one-second timer keeps recreating it if it disappears.
        If Процессы_симулятора.Length > 0 Then
            ' Симулятор запущен
            SimConnectInstance = New SimConnect : SimConnectInstance.Show()

            Dim Timer_восстановление_окна_SimConnect As New DispatcherTimer With {.Interval = New TimeSpan(0, 0, 0, 0, 1000)}
            AddHandler Timer_восстановление_окна_SimConnect.Tick, AddressOf Timer_восстановление_окна_SimConnect_Tick
            Timer_восстановление_окна_SimConnect.Start()
            Симулятор_запущен = True
        Else
            ' Симулятор не запущен
            If Not Уже_спрашивали Then
                ' Пользователя про запуск симулятора еще не спрашивали, показал ему окно запуска симулятора
                Экран_Запуск_симулятора.Visibility = Visibility.Visible
            End If
        End If
    End Sub

    ''' <summary>
    ''' Each tick checks only Visible. Once the user closes the window it becomes invisible, and a
    ''' fresh instance replaces the reference held in SimConnectInstance.
    ''' </summary>
    Private Sub Timer_восстановление_окна_SimConnect_Tick(sender As Object, e As EventArgs)
        If SimConnectInstance.Visible = False Then
            ' Пользователь закрыл окно
            SimConnectInstance = New SimConnect : SimConnectInstance.Show() ' Запускаем снова окно подключения 
        End If
        ' Command states are re-queried on every tick, so command-bound controls update without
        ' any user input.
        CommandManager.InvalidateRequerySuggested()
    End Sub

    ''' <summary>
    ''' The launcher is started and killed after one second, and then the simulator executable is
    ''' started directly. The Sleep blocks the UI thread for that second.
    ''' </summary>
    Private Sub Запуск_симулятора(sender As Object, e As MouseButtonEventArgs)
        Уже_спрашивали = True
        Экран_Запуск_симулятора.Visibility = Visibility.Collapsed

        Dim Запускатель_Process As New ProcessStartInfo With {
                                .FileName = "fslauncher.dll",
                                .CreateNoWindow = True,
                                .UseShellExecute = False}
        System.Diagnostics.Process.Start(Запускатель_Process)
        System.Threading.Thread.Sleep(1000) ' Ждем секунду
        ' Прибиваем программу-лаунчер
        For Each proc In Process.GetProcesses
            ' Every process whose name equals the launcher's file name is killed, not only the one
            ' started above.
            If proc.ProcessName = "fslauncher.dll" Then proc.Kill() ' убиваем процесс с этим именем
        Next proc
        Dim appData As String = Environment.GetEnvironmentVariable("appdata") ' Определяем путь к папке AppData

        ' This default path is used only if the config file has no InstalledPackagesPath line.
        ' Either way, the process starts only if the resulting file exists.
        Dim Path_Simulator = "C:\Microsoft Flight Simulator 2020 Premium Deluxe\FlightSimulator.exe" ' Указываем путь для запуска по умолчанию. Если полный путь не будет найден, будем использовать этот файл

        If File.Exists(appData + "\Microsoft Flight Simulator\UserCfg.opt") Then
            Dim Content As New StreamReader(appData + "\Microsoft Flight Simulator\UserCfg.opt")
            Dim InstalledPackagesPath As String = "" ' Переменная куда будет считаваться путь из UserCfg.opt

            ' Every line is read, so the last line starting with InstalledPackagesPath wins. A
            ' line such as InstalledPackagesPath "D:\Sim\" loses the key and the quotes, giving
            ' D:\Sim\ with the executable name appended.
            Do While Content.Peek() <> -1
                InstalledPackagesPath = Content.ReadLine()
                If InstalledPackagesPath.StartsWith("InstalledPackagesPath") Then
                    ' Нашли путь к папке, в которой установлен MSFS
                    Path_Simulator = InstalledPackagesPath.Replace("InstalledPackagesPath " + Chr(34), "").Replace(Chr(34), "").Replace("HLM_Packages", "") + "FlightSimulator.exe"
                End If
            Loop
            Content.Close()

            If File.Exists(Path_Simulator) Then
                System.Diagnostics.Process.Start(Path_Simulator, "-fastlaunch")
            End If
        End If

        ' Устанавливаем Timer для проверки, запущен ли симулятор
        Dim Timer_ожидания_запуска_симулятора As New DispatcherTimer With {.Interval = New TimeSpan(0, 0, 0, 0, 1000)}
        ' This timer is never stopped. After Симулятор_запущен becomes True, its ticks only
        ' re-query commands.
        AddHandler Timer_ожидания_запуска_симулятора.Tick, AddressOf Timer_ожидания_запуска_симулятора_Tick
        Timer_ожидания_запуска_симулятора.Start()
    End Sub
    ''' <summary>
    ''' Проверка_запущен_ли_симулятор runs only while no simulator has been found. The tick that
    ''' finds one sets the flag, so the SimConnect window and its restore timer are created once.
    ''' </summary>
    Private Sub Timer_ожидания_запуска_симулятора_Tick(sender As Object, e As EventArgs)
        If Симулятор_запущен = False Then Проверка_запущен_ли_симулятор()
        CommandManager.InvalidateRequerySuggested()
    End Sub


    ''' <summary>
    ''' Dismissing the prompt also counts as having asked, so later checks do not show it again.
    ''' </summary>
    Private Sub Скрыть_экран_запуск_симулятора(sender As Object, e As MouseButtonEventArgs)
        Экран_Запуск_симулятора.Visibility = Visibility.Collapsed
        Уже_спрашивали = True
    End Sub

    Private Sub Скрыть_экран_служебное_модальное_окно(sender As Object, e As MouseButtonEventArgs)
        Экран_Служебное_модальное_окно.Visibility = Visibility.Collapsed
    End Sub

    ''' <summary>
    ''' Position and size are written only if the settings file already exists. Slider, image and
    ''' shortcut values are written only by cmdSaveSettings.
    ''' </summary>
    Private Sub cmdCloseForm(sender As Object, e As MouseButtonEventArgs)
        Сохранение_позиции_и_масштаба()
        Close()
    End Sub
    ''' <summary>
    ''' The loop runs from 0 to Waypoint_count inclusive. Any index that fails on either array is
    ''' skipped by the empty Catch, and later indices are still processed.
    ''' </summary>
    Public Sub Навешивание_событий_на_вертикальные_пунктиры()
        ' Навешиваем события для вертикальных пунктиров
        For i = 0 To SimConnectInstance.Waypoint_count
            Try
                SimConnectInstance.Вертикальный_пунктир_arr(i).AddHandler(MouseEnterEvent, New MouseEventHandler(AddressOf Обработчик_наведения_мышки_на_вертикальный_пунктир))
                SimConnectInstance.Вертикальный_пунктир_arr(i).AddHandler(MouseLeaveEvent, New MouseEventHandler(AddressOf Обработчик_убирания_мышки_с_вертикального_пунктира))

                SimConnectInstance.Waypoint_label_arr(i).AddHandler(MouseEnterEvent, New MouseEventHandler(AddressOf Обработчик_наведения_мышки_на_вертикальный_пунктир))
                SimConnectInstance.Waypoint_label_arr(i).AddHandler(MouseLeaveEvent, New MouseEventHandler(AddressOf Обработчик_убирания_мышки_с_вертикального_пунктира))
            Catch ex As Exception
            End Try
        Next
    End Sub
    Public Sub Обработчик_наведения_мышки_на_вертикальный_пунктир(На_кого_нажали As Object, e As EventArgs)
        Try
            ' The array index comes from the element's name, e.g. "VP3" or "WPL3" both give 3. So
            ' a line and its label with the same number highlight together.
            Dim Номер As Integer = Val(На_кого_нажали.Name.Replace("VP", "").Replace("WPL", ""))
            SimConnectInstance.Вертикальный_пунктир_arr(Номер).Stroke = New SolidColorBrush(Color.FromRgb(251, 117, 233))
            SimConnectInstance.Waypoint_label_arr(Номер).Foreground = New SolidColorBrush(Color.FromRgb(251, 117, 233))
            SimConnectInstance.Waypoint_label_arr(Номер).Borderbrush = New SolidColorBrush(Color.FromRgb(251, 117, 233))
        Catch ex As Exception

        End Try
    End Sub
    ''' <summary>
    ''' This handler restores the colours set by the hover handler: grey stroke and border, and
    ''' white label text.
    ''' </summary>
    Public Sub Обработчик_убирания_мышки_с_вертикального_пунктира(На_кого_нажали As Object, e As EventArgs)
        Dim Номер As Integer = Val(На_кого_нажали.Name.Replace("VP", "").Replace("WPL", ""))
        SimConnectInstance.Вертикальный_пунктир_arr(Номер).Stroke = New SolidColorBrush(Color.FromRgb(117, 119, 141))
        SimConnectInstance.Waypoint_label_arr(Номер).Foreground = New SolidColorBrush(Colors.White)
        SimConnectInstance.Waypoint_label_arr(Номер).Borderbrush = New SolidColorBrush(Color.FromRgb(117, 119, 141))
    End Sub

    ''' <summary>
    ''' Only flags on SimConnectInstance are changed here. The actual plan reload is left to
    ''' whatever reads Изменилось_количество_точек.
    ''' </summary>
    Private Sub cmdPlanUpdate(sender As Object, e As MouseButtonEventArgs) Handles lblPlanUpdate.MouseDown

        ' Изменяем переменные и сбрасываем отладочные значения
        SimConnectInstance.Изменилось_количество_точек = True ' План был обновлен
        SimConnectInstance.Ждем_что_пользователь_согласует_изменение_плана = 0 ' Активную точку не отображаем
        SimConnectInstance.Waypoint_count_текущее = 0 ' Сбрасываем отладку, чтобы перестало прыгать

    End Sub

    ''' <summary>
    ''' Records 5 to 8 are the same ones cmdSaveSettings writes. The file is only opened when it
    ''' already exists, so closing before any save creates nothing.
    ''' </summary>
    Public Sub Сохранение_позиции_и_масштаба()
        If File.Exists(Файл_настроек) Then
            FileOpen(1, Файл_настроек, OpenMode.Random, , , 154)
            FilePut(1, Left, 5)
            FilePut(1, Top, 6)
            FilePut(1, Width, 7)
            FilePut(1, Height, 8)
            FileClose(1)
        End If
    End Sub
    ''' <summary>
    ''' isWiden is set on mouse down on the drag rectangle and cleared on release. Moves without it
    ''' change nothing.
    ''' </summary>
    Private isWiden As Boolean
    Private Sub window_initiateWiden(sender As Object, e As MouseEventArgs)
        isWiden = True
    End Sub

    Private Sub window_Widen(sender As Object, e As MouseEventArgs)
        Dim rectangleDragger As Rectangle = sender
        If isWiden Then
            ' Capturing the mouse keeps move events coming to the rectangle after the pointer
            ' leaves it during a fast drag.
            rectangleDragger.CaptureMouse()
            ' The new width is the pointer's X within the window plus 5, e.g. a pointer at 300
            ' gives a width of 305. Non-positive results are ignored.
            Dim width As Double = e.GetPosition(Me).X + 5
            If width > 0 Then Me.Width = width
        End If

    End Sub
    Private Sub window_endWiden(sender As Object, e As MouseEventArgs)
        isWiden = False
        Dim r As Rectangle = sender
        r.ReleaseMouseCapture()
    End Sub
    ''' <summary>
    ''' Any exception from DragMove is swallowed, so a press that cannot start a drag does nothing.
    ''' </summary>
    Public Sub DragWindow(sender As Object, e As MouseButtonEventArgs) Handles BlurBlock.MouseLeftButtonDown
        Try
            DragMove()
        Catch ex As Exception

        End Try
    End Sub
    Private Контент_информационного_окна As String
    Private Sub Отображение_информации(sender As Object, e As MouseButtonEventArgs) Handles btnNewVersionConInfo.MouseDown
        Экран_Служебное_модальное_окно.Visibility = Visibility.Visible
        ' The text shown depends on the clicked element's Name. For any other name, the previous
        ' content of the information window is shown again.
        Select Case sender.Name
            Case ("SimConInfo")
                ' Показываем информацию о версии SimConnect https://forums.flightsimulator.com/t/faq-simconnect-and-missing-dlls/14916
                Dim FullName As String = Reflection.Assembly.Load("Microsoft.FlightSimulator.SimConnect").FullName
                Dim Location As String = Reflection.Assembly.Load("Microsoft.FlightSimulator.SimConnect").Location
                Dim ImageRuntimeVersion As String = Reflection.Assembly.Load("Microsoft.FlightSimulator.SimConnect").ImageRuntimeVersion

                Контент_информационного_окна = "SIMCONNECT INFORMATION: "
                Контент_информационного_окна += vbNewLine
                Контент_информационного_окна += "-----------------------------------------------------------------------"
                Контент_информационного_окна += vbNewLine
                Контент_информационного_окна += "FullName = " + FullName
                Контент_информационного_окна += vbNewLine + vbNewLine
                Контент_информационного_окна += "ImageRuntimeVersion = " + ImageRuntimeVersion
                Контент_информационного_окна += vbNewLine + vbNewLine
                Контент_информационного_окна += "Location = " + Location
                Контент_информационного_окна += vbNewLine + vbNewLine
                Контент_информационного_окна += "Framework Version = " + System.Runtime.InteropServices.RuntimeInformation.FrameworkDescription


            ' This text is built by Проверка_новой_версии and is empty if no newer version was
            ' reported.
            Case ("btnNewVersionConInfo")
                Контент_информационного_окна = Что_нового_в_новой_версии
        End Select

        ContentInformationText.Text = Контент_информационного_окна
    End Sub
    Private Что_нового_в_новой_версии As String
    Private Данные_о_новой_версии() As String
    Public Sub Проверка_новой_версии()
        Dim wc As New WebClient

        ' Setting Proxy to Nothing makes WebClient connect directly and skip proxy detection.
        wc.Proxy = Nothing
        wc.Encoding = System.Text.Encoding.UTF8

        Dim ini_Path As String = "http://updates.flightpanel.example/work/FHP.ini"
        ' A failed download is swallowed and leaves Данные_о_новой_версии as Nothing, which skips
        ' the whole update block below.
        Try
            Данные_о_новой_версии = wc.DownloadString(ini_Path).Split(vbCrLf)
        Catch ex As Exception

        End Try


        If Данные_о_новой_версии IsNot Nothing Then
            ' Файл данных с сайта существует
            If assemblyVersion <> Данные_о_новой_версии(0) Then
                ' Информация на сайте отлична от информация об текущей версии данной программы: предлагаем установить новую версию FHP
                Authorized.Visibility = Visibility.Hidden
                NewVersionBlock.Visibility = Visibility.Visible
                Сброс_выбора_экрана()
                lblABOUT.Foreground = New SolidColorBrush(Colors.White)
                ЭкранABOUT.Visibility = Visibility.Visible
                О_новой_версии.Text = "New Version " + Данные_о_новой_версии(0) + " is avialable!"
                Что_нового_в_новой_версии = "UPDATE OF VERSION " + Данные_о_новой_версии(0) + ":"
                ' Starting at 2 leaves the version and the installer address out of the "what's
                ' new" text.
                For i = 2 To Данные_о_новой_версии.Length - 1
                    Что_нового_в_новой_версии += vbCrLf
                    Что_нового_в_новой_версии += Данные_о_новой_версии(i)
                Next

            End If

        End If
    End Sub
    ''' <summary>
    ''' The installer is always saved under the same name in the temp folder, so each download
    ''' overwrites the previous one.
    ''' </summary>
    Private ReadOnly InstallerPath As String = IO.Path.Combine(IO.Path.GetTempPath(), "FHPInstall.exe")
    Private Sub Download_and_install(sender As Object, e As MouseButtonEventArgs)
        NewVersionBlock.Visibility = Visibility.Hidden
        DownloadProgressBar.Visibility = Visibility.Visible
        Try
            _Downloader = New WebFileDownloader()
            ' The download reports through the _Downloader events below. Exceptions thrown while
            ' starting it, including when no update data was loaded, end in the message box.
            _Downloader.DownloadFileWithProgress(Данные_о_новой_версии(1), InstallerPath)
        Catch ex As Exception
            MessageBox.Show("Error: " & ex.Message)
        End Try

    End Sub
    Private WithEvents _Downloader As WebFileDownloader
    ''' <summary>
    ''' The progress bar's maximum is the file size in bytes. Sizes over Int32.MaxValue make
    ''' Convert.ToInt32 throw.
    ''' </summary>
    Private Sub _Downloader_FileDownloadSizeObtained(iFileSize As Long) Handles _Downloader.FileDownloadSizeObtained
        ProgBar.Value = 0.0
        ProgBar.Maximum = Convert.ToInt32(iFileSize)
    End Sub

    Private Sub _Downloader_FileDownloadComplete() Handles _Downloader.FileDownloadComplete
        ProgBar.Value = ProgBar.Maximum
        ' The panel stops being topmost before the installer starts, so the installer's window is
        ' not covered.
        Window.Topmost = False
        System.Diagnostics.Process.Start(InstallerPath)

    End Sub
    Private Sub _Downloader_FileDownloadFailed(ex As Exception) Handles _Downloader.FileDownloadFailed
        MessageBox.Show("An error has occured during download: " & ex.Message)

    End Sub
    Private Sub _Downloader_AmountDownloadedChanged(iNewProgress As Long) Handles _Downloader.AmountDownloadedChanged
        ProgBar.Value = Convert.ToInt32(iNewProgress)
        ' DoEvents pumps pending messages so the progress bar can repaint while the download
        ' reports progress.
        System.Windows.Forms.Application.DoEvents()
    End Sub
    Private Sub Открыть_сайт(sender As Object, e As MouseButtonEventArgs)
        Process.Start("http://flightpanel.example/FlightHelpPanel")
    End Sub
    ''' <summary>
    ''' Each wheel notch moves the slider by 5 in the wheel's direction, whatever the size of Delta.
    ''' </summary>
    Public Sub SliderThrottle_MouseWheel(sender As Object, e As MouseWheelEventArgs)
        If e.Delta > 0 Then sender.Value += 5
        If e.Delta < 0 Then sender.Value -= 5
    End Sub
    Public Sub SliderThrottle_DragCompleted(sender As Object, e As System.Windows.Controls.Primitives.DragCompletedEventArgs)
    End Sub
    ''' <summary>
    ''' Every change of the slider value is passed on as it happens, including each step from the
    ''' mouse wheel.
    ''' </summary>
    Private Sub Slider_ValueChanged(sender As Object, e As RoutedPropertyChangedEventArgs(Of Double))
        If SimConnectInstance IsNot Nothing Then SimConnectInstance.SetSliderThrottleValue(sender.Value) ' Передаем значение в класс SimConnect
    End Sub
    ''' <summary>
    ''' Entering a slider makes the panel topmost and active. Nothing here resets Topmost
    ''' afterwards.
    ''' </summary>
    Private Sub SliderMouseEnter(sender As Object, e As MouseEventArgs)
        MainWindowInstance.Topmost = True
        MainWindowInstance.Activate()
        MainWindowInstance.Focus()
        MainWindowInstance.Activate()
    End Sub
    Private Sub btnINDICATORSclick(sender As Object, e As MouseButtonEventArgs)
        Сброс_выбора_экрана()
        ЭкранINDICATORS.Visibility = Visibility.Visible
        lblINDICATORS.Foreground = New SolidColorBrush(Colors.White)
    End Sub
    Private Sub btnVTclick(sender As Object, e As MouseButtonEventArgs)
        Сброс_выбора_экрана()
        If SimConnectInstance IsNot Nothing Then
            ' With no waypoints, the airport information screen opens instead of the flight plan
            ' screen. Without SimConnectInstance, no screen is shown and the label is not
            ' highlighted.
            If SimConnectInstance.Waypoint_count = 0 Then
                Вкл_экран_инф_об_аэропорте()
                ЭкранAPTINFO.Visibility = Visibility.Visible
            Else
                ЭкранVT.Visibility = Visibility.Visible
            End If


            lblVT.Foreground = New SolidColorBrush(Colors.White)
        End If
    End Sub
    Public Sub Вкл_экран_инф_об_аэропорте()
        Таблица_полос.Children.Clear()
        If SimConnectInstance IsNot Nothing Then SimConnectInstance.Заполняем_массив_NearestApt_из_ARPT_RWY() ' Перед открытием экрана заполняем данными

        TextBlock_Destination.Visibility = Visibility.Hidden
        ICAOTextBox.Visibility = Visibility.Visible
        lblFIND.Visibility = Visibility.Visible

        ' The box is filled from NearestApt(0, 0) after the array has been refilled above.
        ' SelectAll lets the next typed code replace it.
        If SimConnectInstance IsNot Nothing Then ICAOTextBox.Text = SimConnectInstance.NearestApt(0, 0)
        ICAOTextBox.Focus()
        ICAOTextBox.SelectAll()
    End Sub
    ''' <summary>
    ''' The flight plan screen is hidden here because this handler opens the airport screen from
    ''' within it.
    ''' </summary>
    Private Sub cmdNearestApt(sender As Object, e As MouseButtonEventArgs) Handles lblNearestApt.MouseDown
        Вкл_экран_инф_об_аэропорте()
        ЭкранVT.Visibility = Visibility.Hidden
        ЭкранAPTINFO.Visibility = Visibility.Visible
    End Sub
    ''' <summary>
    ''' The TCAS screen is shown after all screens are reset, and its label is highlighted white.
    ''' </summary>
    Private Sub btnTCASclick(sender As Object, e As MouseButtonEventArgs)
        Сброс_выбора_экрана()
        ЭкранTCAS.Visibility = Visibility.Visible
        lblTCAS.Foreground = New SolidColorBrush(Colors.White)
    End Sub

End Class
