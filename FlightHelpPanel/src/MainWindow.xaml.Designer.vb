Partial Public Class MainWindow
    Inherits Global.System.Windows.Window
    Implements Global.System.Windows.Markup.IComponentConnector

    Private _contentLoaded As Boolean

    Friend WithEvents Window As FlightHelpPanel.MainWindow
    Friend WithEvents Основной_холст As Global.System.Windows.Controls.Canvas
    Friend WithEvents Основная_текстура As Global.System.Windows.Shapes.Rectangle
    Friend WithEvents RectangleBright As Global.System.Windows.Shapes.Rectangle
    Friend WithEvents Колесо_триммера_группа As Global.System.Windows.Controls.Canvas
    Friend WithEvents Кнопка_Neutral As Global.System.Windows.Controls.Canvas
    Friend WithEvents Rect_neutral As Global.System.Windows.Shapes.Rectangle
    Friend WithEvents Кнопка_нейтраль_тень As Global.System.Windows.Controls.Image
    Friend WithEvents TextBlock_neutral As Global.System.Windows.Controls.TextBlock
    Friend WithEvents Объем_выреза As Global.System.Windows.Controls.Image
    Friend WithEvents Вырез_колеса_триммера As Global.System.Windows.Shapes.Rectangle
    Friend WithEvents Колесо_триммера As Global.System.Windows.Controls.Image
    Friend WithEvents TextBlock_Destination As Global.System.Windows.Controls.TextBlock
    Friend WithEvents ICAOTextBox As Global.System.Windows.Controls.TextBox
    Friend WithEvents lblFIND As Global.System.Windows.Controls.Label
    Friend WithEvents Таблица_полос As Global.System.Windows.Controls.WrapPanel
    Friend WithEvents ЭкранTCAS As Global.System.Windows.Controls.Border
    Friend WithEvents onenm As Global.System.Windows.Controls.Label
    Friend WithEvents tennm As Global.System.Windows.Controls.Label
    Friend WithEvents tvennm As Global.System.Windows.Controls.Label
    Friend WithEvents RangeFortyNm As Global.System.Windows.Controls.Label
    Friend WithEvents lblRangeDecr As Global.System.Windows.Controls.Label
    Friend WithEvents lblRangeIncr As Global.System.Windows.Controls.Label
    Friend WithEvents onemode As Global.System.Windows.Controls.Label
    Friend WithEvents twomode As Global.System.Windows.Controls.Label
    Friend WithEvents thremode As Global.System.Windows.Controls.Label
    Friend WithEvents formode As Global.System.Windows.Controls.Label
    Friend WithEvents TCAS_monitor As Global.System.Windows.Controls.Canvas
    Friend WithEvents Подробно_о_трафике As Global.System.Windows.Controls.WrapPanel
    Friend WithEvents TrafSelect As Global.System.Windows.Controls.TextBlock
    Friend WithEvents selbew As Global.System.Windows.Controls.Label
    Friend WithEvents selnext As Global.System.Windows.Controls.Label
    Friend WithEvents ЭкранSETTINGS As Global.System.Windows.Controls.Border
    Friend WithEvents TextureNum As Global.System.Windows.Controls.TextBlock
    Friend WithEvents BGName As Global.System.Windows.Controls.TextBlock
    Friend WithEvents SliderBright As Global.System.Windows.Controls.Slider
    Friend WithEvents SliderOpacity As Global.System.Windows.Controls.Slider
    Friend WithEvents Отображение_сочетания_клавиш As Global.System.Windows.Controls.StackPanel
    Friend WithEvents btnSaveSettings As Global.System.Windows.Controls.Label
    Friend WithEvents ЭкранABOUT As Global.System.Windows.Controls.Border
    Friend WithEvents SimConInfo As Global.System.Windows.Controls.Label
    Friend WithEvents Version As Global.System.Windows.Controls.TextBlock
    Friend WithEvents Authorized As Global.System.Windows.Controls.StackPanel
    Friend WithEvents OwnerName As Global.System.Windows.Controls.TextBlock
    Friend WithEvents NewVersionBlock As Global.System.Windows.Controls.StackPanel
    Friend WithEvents О_новой_версии As Global.System.Windows.Controls.TextBlock
    Friend WithEvents btnNewVersionConInfo As Global.System.Windows.Controls.Label
    Friend WithEvents DownloadProgressBar As Global.System.Windows.Controls.StackPanel
    Friend WithEvents ProgBar As Global.System.Windows.Controls.ProgressBar
    Friend WithEvents Экран_Служебное_модальное_окно As Global.System.Windows.Controls.Border
    Friend WithEvents ContentInformationText As Global.System.Windows.Controls.TextBlock
    Friend WithEvents Экран_Запуск_симулятора As Global.System.Windows.Controls.Border
    Friend WithEvents Изменение_размера As Global.System.Windows.Shapes.Rectangle
    Friend WithEvents BlurBlock As Global.System.Windows.Shapes.Rectangle
    Friend WithEvents Блокировка As Global.System.Windows.Controls.Border

    <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
     Global.System.CodeDom.Compiler.GeneratedCodeAttribute("PresentationBuildTasks", "4.0.0.0")>  _
    Public Sub InitializeComponent() Implements Global.System.Windows.Markup.IComponentConnector.InitializeComponent
        If _contentLoaded Then
            Return
        End If
        _contentLoaded = True
        Dim resourceLocater As Global.System.Uri = New Global.System.Uri("/FlightHelpPanel;component/mainwindow.xaml", Global.System.UriKind.Relative)
        Global.System.Windows.Application.LoadComponent(Me, resourceLocater)
    End Sub

    <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
     Global.System.CodeDom.Compiler.GeneratedCodeAttribute("PresentationBuildTasks", "4.0.0.0"),  _
     Global.System.ComponentModel.EditorBrowsableAttribute(Global.System.ComponentModel.EditorBrowsableState.Never)>  _
    Public Sub Connect(ByVal connectionId As Integer, ByVal target As Object) Implements Global.System.Windows.Markup.IComponentConnector.Connect
        If (connectionId = 1) Then
            Me.Window = CType(target, FlightHelpPanel.MainWindow)
            AddHandler Me.Window.Loaded, New System.Windows.RoutedEventHandler(AddressOf Me.Window_loaded)
            Return
        End If
        If (connectionId = 2) Then
            Me.Основной_холст = CType(target, System.Windows.Controls.Canvas)
            Return
        End If
        If (connectionId = 3) Then
            Me.Основная_текстура = CType(target, System.Windows.Shapes.Rectangle)
            Return
        End If
        If (connectionId = 4) Then
            Me.RectangleBright = CType(target, System.Windows.Shapes.Rectangle)
            Return
        End If
        If (connectionId = 5) Then
            AddHandler CType(target, System.Windows.Controls.Image).MouseLeftButtonDown, New System.Windows.Input.MouseButtonEventHandler(AddressOf Me.DragWindow)
            Return
        End If
        If (connectionId = 6) Then
            Me.Колесо_триммера_группа = CType(target, System.Windows.Controls.Canvas)
            Return
        End If
        If (connectionId = 7) Then
            Me.Кнопка_Neutral = CType(target, System.Windows.Controls.Canvas)
            Return
        End If
        If (connectionId = 8) Then
            Me.Rect_neutral = CType(target, System.Windows.Shapes.Rectangle)
            Return
        End If
        If (connectionId = 9) Then
            Me.Кнопка_нейтраль_тень = CType(target, System.Windows.Controls.Image)
            Return
        End If
        If (connectionId = 10) Then
            Me.TextBlock_neutral = CType(target, System.Windows.Controls.TextBlock)
            Return
        End If
        If (connectionId = 11) Then
            Me.Объем_выреза = CType(target, System.Windows.Controls.Image)
            Return
        End If
        If (connectionId = 12) Then
            Me.Вырез_колеса_триммера = CType(target, System.Windows.Shapes.Rectangle)
            Return
        End If
        If (connectionId = 13) Then
            Me.Колесо_триммера = CType(target, System.Windows.Controls.Image)
            Return
        End If
        If (connectionId = 14) Then
            Me.Светотень_колеса_триммера = CType(target, System.Windows.Controls.Image)
            Return
        End If
        If (connectionId = 15) Then
            Me.КолесоBright = CType(target, System.Windows.Shapes.Rectangle)
            Return
        End If
        If (connectionId = 16) Then
            Me.Вращение_колеса_вверх = CType(target, System.Windows.Controls.Primitives.RepeatButton)
            Return
        End If
        If (connectionId = 17) Then
            Me.Вращение_колеса_вниз = CType(target, System.Windows.Controls.Primitives.RepeatButton)
            Return
        End If
        If (connectionId = 18) Then
            Me.SlThrotBrigh = CType(target, System.Windows.Shapes.Rectangle)
            Return
        End If
        If (connectionId = 19) Then
            Me.ThrottleSlider = CType(target, System.Windows.Controls.Slider)
            AddHandler Me.ThrottleSlider.MouseWheel, New System.Windows.Input.MouseWheelEventHandler(AddressOf Me.SliderThrottle_MouseWheel)
            Me.ThrottleSlider.AddHandler(System.Windows.Controls.Primitives.Thumb.DragCompletedEvent, New System.Windows.Controls.Primitives.DragCompletedEventHandler(AddressOf Me.SliderThrottle_DragCompleted))
            AddHandler Me.ThrottleSlider.ValueChanged, New System.Windows.RoutedPropertyChangedEventHandler(Of Double)(AddressOf Me.Slider_ValueChanged)
            AddHandler Me.ThrottleSlider.MouseEnter, New System.Windows.Input.MouseEventHandler(AddressOf Me.SliderMouseEnter)
            Return
        End If
        If (connectionId = 20) Then
            Me.Кнопка_Реверс = CType(target, System.Windows.Controls.Canvas)
            Return
        End If
        If (connectionId = 21) Then
            Me.Rect_Revers = CType(target, System.Windows.Shapes.Rectangle)
            Return
        End If
        If (connectionId = 22) Then
            Me.Кнопка_Реверс_тень = CType(target, System.Windows.Controls.Image)
            Return
        End If
        If (connectionId = 23) Then
            Me.TextBlock_Revers = CType(target, System.Windows.Controls.TextBlock)
            Return
        End If
        If (connectionId = 24) Then
            Me.Bevel_Экрана = CType(target, System.Windows.Controls.Image)
            Return
        End If
        If (connectionId = 25) Then
            Me.Экран = CType(target, System.Windows.Controls.Border)
            AddHandler Me.Экран.MouseLeftButtonDown, New System.Windows.Input.MouseButtonEventHandler(AddressOf Me.DragWindow)
            Return
        End If
        If (connectionId = 26) Then
            Me.Кнопки_переключения_экранов = CType(target, System.Windows.Controls.Border)
            Return
        End If
        If (connectionId = 27) Then
            Me.lblINDICATORS = CType(target, System.Windows.Controls.Label)
            AddHandler Me.lblINDICATORS.MouseDown, New System.Windows.Input.MouseButtonEventHandler(AddressOf Me.btnINDICATORSclick)
            Return
        End If
        If (connectionId = 28) Then
            Me.lblVT = CType(target, System.Windows.Controls.Label)
            AddHandler Me.lblVT.MouseDown, New System.Windows.Input.MouseButtonEventHandler(AddressOf Me.btnVTclick)
            Return
        End If
        If (connectionId = 29) Then
            Me.lblTCASred = CType(target, System.Windows.Controls.Label)
            Return
        End If
        If (connectionId = 30) Then
            Me.lblTCAS = CType(target, System.Windows.Controls.Label)
            AddHandler Me.lblTCAS.MouseDown, New System.Windows.Input.MouseButtonEventHandler(AddressOf Me.btnTCASclick)
            Return
        End If
        If (connectionId = 31) Then
            Me.lblSETTINGS = CType(target, System.Windows.Controls.Label)
            AddHandler Me.lblSETTINGS.MouseDown, New System.Windows.Input.MouseButtonEventHandler(AddressOf Me.btnSETTINGSclick)
            Return
        End If
        If (connectionId = 32) Then
            Me.lblABOUT = CType(target, System.Windows.Controls.Label)
            AddHandler Me.lblABOUT.MouseDown, New System.Windows.Input.MouseButtonEventHandler(AddressOf Me.btnABOUTclick)
            Return
        End If
        If (connectionId = 33) Then
            Me.ЭкранINDICATORS = CType(target, System.Windows.Controls.Border)
            Return
        End If
        If (connectionId = 34) Then
            Me.Область_основной_информации = CType(target, System.Windows.Controls.DockPanel)
            Return
        End If
        If (connectionId = 35) Then
            Me.Панель_транспарантов = CType(target, System.Windows.Controls.StackPanel)
            Return
        End If
        If (connectionId = 36) Then
            Me.ТранспPKGBRK = CType(target, System.Windows.Controls.Label)
            Return
        End If
        If (connectionId = 37) Then
            Me.ТранспGEAR = CType(target, System.Windows.Controls.Label)
            Return
        End If
        If (connectionId = 38) Then
            Me.ТранспLIGHT = CType(target, System.Windows.Controls.Label)
            Return
        End If
        If (connectionId = 39) Then
            Me.ТранспSPDBRK = CType(target, System.Windows.Controls.Label)
            Return
        End If
        If (connectionId = 40) Then
            Me.Линия = CType(target, System.Windows.Shapes.Line)
            Return
        End If
        If (connectionId = 41) Then
            Me.Область_слайдеров = CType(target, System.Windows.Controls.StackPanel)
            Return
        End If
        If (connectionId = 42) Then
            Me.Триммер = CType(target, System.Windows.Controls.Border)
            Return
        End If
        If (connectionId = 43) Then
            Me.lblTrim = CType(target, System.Windows.Controls.TextBlock)
            Return
        End If
        If (connectionId = 44) Then
            Me.TrimSlider = CType(target, System.Windows.Controls.Slider)
            Return
        End If
        If (connectionId = 45) Then
            Me.РУД = CType(target, System.Windows.Controls.Border)
            Return
        End If
        If (connectionId = 46) Then
            Me.lblThrottleSliderGraph = CType(target, System.Windows.Controls.Label)
            Return
        End If
        If (connectionId = 47) Then
            Me.lblThrottle = CType(target, System.Windows.Controls.TextBlock)
            Return
        End If
        If (connectionId = 48) Then
            Me.ThrottleSliderGraph = CType(target, System.Windows.Controls.Slider)
            Return
        End If
        If (connectionId = 49) Then
            Me.Закрылки = CType(target, System.Windows.Controls.Border)
            Return
        End If
        If (connectionId = 50) Then
            Me.lblFlaps = CType(target, System.Windows.Controls.TextBlock)
            Return
        End If
        If (connectionId = 51) Then
            Me.FlapsSlider = CType(target, System.Windows.Controls.Slider)
            Return
        End If
        If (connectionId = 52) Then
            Me.Вертикальная = CType(target, System.Windows.Controls.Border)
            Return
        End If
        If (connectionId = 53) Then
            Me.lblVS = CType(target, System.Windows.Controls.TextBlock)
            Return
        End If
        If (connectionId = 54) Then
            Me.VSSlider = CType(target, System.Windows.Controls.Slider)
            Return
        End If
        If (connectionId = 55) Then
            Me.Отладочные_тексты_пока = CType(target, System.Windows.Controls.StackPanel)
            Return
        End If
        If (connectionId = 56) Then
            Me.Часы = CType(target, System.Windows.Controls.Canvas)
            Return
        End If
        If (connectionId = 57) Then
            Me.Часовая_стрелка = CType(target, System.Windows.Shapes.Line)
            Return
        End If
        If (connectionId = 58) Then
            Me.Минутная_стрелка = CType(target, System.Windows.Shapes.Line)
            Return
        End If
        If (connectionId = 59) Then
            Me.Секундная_стрелка = CType(target, System.Windows.Shapes.Line)
            Return
        End If
        If (connectionId = 60) Then
            Me.TextBlockSimrate = CType(target, System.Windows.Controls.TextBlock)
            Return
        End If
        If (connectionId = 61) Then
            Me.lblTimeReset = CType(target, System.Windows.Controls.Label)
            Return
        End If
        If (connectionId = 62) Then
            Me.lblTimeStart = CType(target, System.Windows.Controls.Label)
            Return
        End If
        If (connectionId = 63) Then
            Me.TOD = CType(target, System.Windows.Controls.TextBlock)
            Return
        End If
        If (connectionId = 64) Then
            Me.ETA = CType(target, System.Windows.Controls.TextBlock)
            Return
        End If
        If (connectionId = 65) Then
            Me.DIS = CType(target, System.Windows.Controls.TextBlock)
            Return
        End If
        If (connectionId = 66) Then
            Me.VSmy = CType(target, System.Windows.Controls.TextBlock)
            Return
        End If
        If (connectionId = 67) Then
            Me.ЭкранVT = CType(target, System.Windows.Controls.Border)
            Return
        End If
        If (connectionId = 68) Then
            Me.CanvasVT = CType(target, System.Windows.Controls.Canvas)
            Return
        End If
        If (connectionId = 69) Then
            Me.CanvasFlightplan = CType(target, System.Windows.Controls.Canvas)
            Return
        End If
        If (connectionId = 70) Then
            Me.CanvasTrackline = CType(target, System.Windows.Controls.Canvas)
            Return
        End If
        If (connectionId = 71) Then
            Me.План_полета_панель_c_кнопками = CType(target, System.Windows.Controls.StackPanel)
            Return
        End If
        If (connectionId = 72) Then
            Me.lblPlanUpdate = CType(target, System.Windows.Controls.Label)
            Return
        End If
        If (connectionId = 73) Then
            Me.lblNearestApt = CType(target, System.Windows.Controls.Label)
            Return
        End If
        If (connectionId = 74) Then
            Me.План_полета_панель = CType(target, System.Windows.Controls.WrapPanel)
            Return
        End If
        If (connectionId = 75) Then
            Me.ЭкранAPTINFO = CType(target, System.Windows.Controls.Border)
            Return
        End If
        If (connectionId = 76) Then
            Me.TextBlock_Destination = CType(target, System.Windows.Controls.TextBlock)
            Return
        End If
        If (connectionId = 77) Then
            Me.ICAOTextBox = CType(target, System.Windows.Controls.TextBox)
            Return
        End If
        If (connectionId = 78) Then
            Me.lblFIND = CType(target, System.Windows.Controls.Label)
            AddHandler Me.lblFIND.MouseDown, New System.Windows.Input.MouseButtonEventHandler(AddressOf Me.cmdFindAptInfo)
            Return
        End If
        If (connectionId = 79) Then
            Me.Таблица_полос = CType(target, System.Windows.Controls.WrapPanel)
            Return
        End If
        If (connectionId = 80) Then
            Me.ЭкранTCAS = CType(target, System.Windows.Controls.Border)
            Return
        End If
        If (connectionId = 81) Then
            Me.onenm = CType(target, System.Windows.Controls.Label)
            Return
        End If
        If (connectionId = 82) Then
            Me.tennm = CType(target, System.Windows.Controls.Label)
            Return
        End If
        If (connectionId = 83) Then
            Me.tvennm = CType(target, System.Windows.Controls.Label)
            Return
        End If
        If (connectionId = 84) Then
            Me.RangeFortyNm = CType(target, System.Windows.Controls.Label)
            Return
        End If
        If (connectionId = 85) Then
            Me.lblRangeDecr = CType(target, System.Windows.Controls.Label)
            Return
        End If
        If (connectionId = 86) Then
            Me.lblRangeIncr = CType(target, System.Windows.Controls.Label)
            Return
        End If
        If (connectionId = 87) Then
            Me.onemode = CType(target, System.Windows.Controls.Label)
            Return
        End If
        If (connectionId = 88) Then
            Me.twomode = CType(target, System.Windows.Controls.Label)
            Return
        End If
        If (connectionId = 89) Then
            Me.thremode = CType(target, System.Windows.Controls.Label)
            Return
        End If
        If (connectionId = 90) Then
            Me.formode = CType(target, System.Windows.Controls.Label)
            Return
        End If
        If (connectionId = 91) Then
            Me.TCAS_monitor = CType(target, System.Windows.Controls.Canvas)
            Return
        End If
        If (connectionId = 92) Then
            Me.Подробно_о_трафике = CType(target, System.Windows.Controls.WrapPanel)
            Return
        End If
        If (connectionId = 93) Then
            Me.TrafSelect = CType(target, System.Windows.Controls.TextBlock)
            Return
        End If
        If (connectionId = 94) Then
            Me.selbew = CType(target, System.Windows.Controls.Label)
            Return
        End If
        If (connectionId = 95) Then
            Me.selnext = CType(target, System.Windows.Controls.Label)
            Return
        End If
        If (connectionId = 96) Then
            Me.ЭкранSETTINGS = CType(target, System.Windows.Controls.Border)
            Return
        End If
        If (connectionId = 97) Then
            Me.TextureNum = CType(target, System.Windows.Controls.TextBlock)
            Return
        End If
        If (connectionId = 98) Then
            AddHandler CType(target, System.Windows.Controls.Label).MouseDown, New System.Windows.Input.MouseButtonEventHandler(AddressOf Me.cmdBackBG)
            Return
        End If
        If (connectionId = 99) Then
            Me.BGName = CType(target, System.Windows.Controls.TextBlock)
            Return
        End If
        If (connectionId = 100) Then
            AddHandler CType(target, System.Windows.Controls.Label).MouseDown, New System.Windows.Input.MouseButtonEventHandler(AddressOf Me.cmdNextBG)
            Return
        End If
        If (connectionId = 101) Then
            Me.SliderBright = CType(target, System.Windows.Controls.Slider)
            Return
        End If
        If (connectionId = 102) Then
            Me.SliderOpacity = CType(target, System.Windows.Controls.Slider)
            Return
        End If
        If (connectionId = 103) Then
            Me.Отображение_сочетания_клавиш = CType(target, System.Windows.Controls.StackPanel)
            Return
        End If
        If (connectionId = 104) Then
            Me.btnSaveSettings = CType(target, System.Windows.Controls.Label)
            AddHandler Me.btnSaveSettings.MouseDown, New System.Windows.Input.MouseButtonEventHandler(AddressOf Me.cmdSaveSettings)
            Return
        End If
        If (connectionId = 105) Then
            Me.ЭкранABOUT = CType(target, System.Windows.Controls.Border)
            Return
        End If
        If (connectionId = 106) Then
            Me.SimConInfo = CType(target, System.Windows.Controls.Label)
            AddHandler Me.SimConInfo.MouseDown, New System.Windows.Input.MouseButtonEventHandler(AddressOf Me.Отображение_информации)
            Return
        End If
        If (connectionId = 107) Then
            AddHandler CType(target, System.Windows.Controls.Label).MouseLeftButtonDown, New System.Windows.Input.MouseButtonEventHandler(AddressOf Me.Открыть_сайт)
            Return
        End If
        If (connectionId = 108) Then
            AddHandler CType(target, System.Windows.Controls.Label).MouseDown, New System.Windows.Input.MouseButtonEventHandler(AddressOf Me.Отображение_информации)
            Return
        End If
        If (connectionId = 109) Then
            AddHandler CType(target, System.Windows.Controls.Label).MouseDown, New System.Windows.Input.MouseButtonEventHandler(AddressOf Me.Отображение_информации)
            Return
        End If
        If (connectionId = 110) Then
            Me.Version = CType(target, System.Windows.Controls.TextBlock)
            Return
        End If
        If (connectionId = 111) Then
            Me.Authorized = CType(target, System.Windows.Controls.StackPanel)
            Return
        End If
        If (connectionId = 112) Then
            Me.OwnerName = CType(target, System.Windows.Controls.TextBlock)
            Return
        End If
        If (connectionId = 113) Then
            Me.NewVersionBlock = CType(target, System.Windows.Controls.StackPanel)
            Return
        End If
        If (connectionId = 114) Then
            Me.О_новой_версии = CType(target, System.Windows.Controls.TextBlock)
            Return
        End If
        If (connectionId = 115) Then
            Me.btnNewVersionConInfo = CType(target, System.Windows.Controls.Label)
            Return
        End If
        If (connectionId = 116) Then
            AddHandler CType(target, System.Windows.Controls.Label).MouseDown, New System.Windows.Input.MouseButtonEventHandler(AddressOf Me.Download_and_install)
            Return
        End If
        If (connectionId = 117) Then
            Me.DownloadProgressBar = CType(target, System.Windows.Controls.StackPanel)
            Return
        End If
        If (connectionId = 118) Then
            Me.ProgBar = CType(target, System.Windows.Controls.ProgressBar)
            Return
        End If
        If (connectionId = 119) Then
            Me.Экран_Служебное_модальное_окно = CType(target, System.Windows.Controls.Border)
            AddHandler Me.Экран_Служебное_модальное_окно.MouseLeftButtonDown, New System.Windows.Input.MouseButtonEventHandler(AddressOf Me.DragWindow)
            Return
        End If
        If (connectionId = 120) Then
            Me.ContentInformationText = CType(target, System.Windows.Controls.TextBlock)
            Return
        End If
        If (connectionId = 121) Then
            AddHandler CType(target, System.Windows.Controls.Label).MouseDown, New System.Windows.Input.MouseButtonEventHandler(AddressOf Me.Скрыть_экран_служебное_модальное_окно)
            Return
        End If
        If (connectionId = 122) Then
            Me.Экран_Запуск_симулятора = CType(target, System.Windows.Controls.Border)
            AddHandler Me.Экран_Запуск_симулятора.MouseLeftButtonDown, New System.Windows.Input.MouseButtonEventHandler(AddressOf Me.DragWindow)
            Return
        End If
        If (connectionId = 123) Then
            AddHandler CType(target, System.Windows.Controls.Label).MouseDown, New System.Windows.Input.MouseButtonEventHandler(AddressOf Me.Запуск_симулятора)
            Return
        End If
        If (connectionId = 124) Then
            AddHandler CType(target, System.Windows.Controls.Label).MouseDown, New System.Windows.Input.MouseButtonEventHandler(AddressOf Me.Скрыть_экран_запуск_симулятора)
            Return
        End If
        If (connectionId = 125) Then
            Me.Изменение_размера = CType(target, System.Windows.Shapes.Rectangle)
            AddHandler Me.Изменение_размера.MouseLeftButtonDown, New System.Windows.Input.MouseButtonEventHandler(AddressOf Me.window_initiateWiden)
            AddHandler Me.Изменение_размера.MouseLeftButtonUp, New System.Windows.Input.MouseButtonEventHandler(AddressOf Me.window_endWiden)
            AddHandler Me.Изменение_размера.MouseMove, New System.Windows.Input.MouseEventHandler(AddressOf Me.window_Widen)
            Return
        End If
        If (connectionId = 126) Then
            Me.BlurBlock = CType(target, System.Windows.Shapes.Rectangle)
            Return
        End If
        If (connectionId = 127) Then
            Me.Блокировка = CType(target, System.Windows.Controls.Border)
            AddHandler Me.Блокировка.MouseLeftButtonDown, New System.Windows.Input.MouseButtonEventHandler(AddressOf Me.DragWindow)
            Return
        End If
        If (connectionId = 128) Then
            AddHandler CType(target, System.Windows.Controls.Label).MouseDown, New System.Windows.Input.MouseButtonEventHandler(AddressOf Me.cmdCloseForm)
            Return
        End If
        If (connectionId = 129) Then
            AddHandler CType(target, System.Windows.Shapes.Rectangle).MouseDown, New System.Windows.Input.MouseButtonEventHandler(AddressOf Me.cmdCloseForm)
            Return
        End If
        Me._contentLoaded = True
    End Sub
End Class
