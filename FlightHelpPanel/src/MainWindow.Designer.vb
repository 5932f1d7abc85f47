Partial Class MainWindow
    Inherits System.Windows.Window

    Friend WithEvents Светотень_колеса_триммера As Global.System.Windows.Controls.Image

    Friend WithEvents КолесоBright As Global.System.Windows.Shapes.Rectangle

    Friend WithEvents Вращение_колеса_вверх As Global.System.Windows.Controls.Primitives.RepeatButton

    Friend WithEvents Вращение_колеса_вниз As Global.System.Windows.Controls.Primitives.RepeatButton

    Friend WithEvents SlThrotBrigh As Global.System.Windows.Shapes.Rectangle

    Friend WithEvents ThrottleSlider As Global.System.Windows.Controls.Slider

    Friend WithEvents Кнопка_Реверс As Global.System.Windows.Controls.Canvas

    Friend WithEvents Rect_Revers As Global.System.Windows.Shapes.Rectangle

    Friend WithEvents Кнопка_Реверс_тень As Global.System.Windows.Controls.Image

    Friend WithEvents TextBlock_Revers As Global.System.Windows.Controls.TextBlock

    Friend WithEvents Bevel_Экрана As Global.System.Windows.Controls.Image

    Friend WithEvents Экран As Global.System.Windows.Controls.Border

    Friend WithEvents Кнопки_переключения_экранов As Global.System.Windows.Controls.Border

    Friend WithEvents lblINDICATORS As Global.System.Windows.Controls.Label

    Friend WithEvents lblVT As Global.System.Windows.Controls.Label

    Friend WithEvents lblTCASred As Global.System.Windows.Controls.Label

    Friend WithEvents lblTCAS As Global.System.Windows.Controls.Label

    Friend WithEvents lblSETTINGS As Global.System.Windows.Controls.Label

    Friend WithEvents lblABOUT As Global.System.Windows.Controls.Label

    Friend WithEvents ЭкранINDICATORS As Global.System.Windows.Controls.Border

    Friend WithEvents Область_основной_информации As Global.System.Windows.Controls.DockPanel

    Friend WithEvents Панель_транспарантов As Global.System.Windows.Controls.StackPanel

    Friend WithEvents ТранспPKGBRK As Global.System.Windows.Controls.Label

    Friend WithEvents ТранспGEAR As Global.System.Windows.Controls.Label

    Friend WithEvents ТранспLIGHT As Global.System.Windows.Controls.Label

    Friend WithEvents ТранспSPDBRK As Global.System.Windows.Controls.Label

    Friend WithEvents Линия As Global.System.Windows.Shapes.Line

    Friend WithEvents Область_слайдеров As Global.System.Windows.Controls.StackPanel

    Friend WithEvents Триммер As Global.System.Windows.Controls.Border

    Friend WithEvents lblTrim As Global.System.Windows.Controls.TextBlock

    Friend WithEvents TrimSlider As Global.System.Windows.Controls.Slider

    Friend WithEvents РУД As Global.System.Windows.Controls.Border

    Friend WithEvents lblThrottleSliderGraph As Global.System.Windows.Controls.Label

    Friend WithEvents lblThrottle As Global.System.Windows.Controls.TextBlock

    Friend WithEvents ThrottleSliderGraph As Global.System.Windows.Controls.Slider

    Friend WithEvents Закрылки As Global.System.Windows.Controls.Border

    Friend WithEvents lblFlaps As Global.System.Windows.Controls.TextBlock

    Friend WithEvents FlapsSlider As Global.System.Windows.Controls.Slider

    Friend WithEvents Вертикальная As Global.System.Windows.Controls.Border

    Friend WithEvents lblVS As Global.System.Windows.Controls.TextBlock

    Friend WithEvents VSSlider As Global.System.Windows.Controls.Slider

    Friend WithEvents Отладочные_тексты_пока As Global.System.Windows.Controls.StackPanel

    Friend WithEvents Часы As Global.System.Windows.Controls.Canvas

    Friend WithEvents Часовая_стрелка As Global.System.Windows.Shapes.Line

    Friend WithEvents Минутная_стрелка As Global.System.Windows.Shapes.Line

    Friend WithEvents Секундная_стрелка As Global.System.Windows.Shapes.Line

    Friend WithEvents TextBlockSimrate As Global.System.Windows.Controls.TextBlock

    Friend WithEvents lblTimeReset As Global.System.Windows.Controls.Label

    Friend WithEvents lblTimeStart As Global.System.Windows.Controls.Label

    Friend WithEvents TOD As Global.System.Windows.Controls.TextBlock

    Friend WithEvents ETA As Global.System.Windows.Controls.TextBlock

    Friend WithEvents DIS As Global.System.Windows.Controls.TextBlock

    Friend WithEvents VSmy As Global.System.Windows.Controls.TextBlock

    Friend WithEvents ЭкранVT As Global.System.Windows.Controls.Border

    Friend WithEvents CanvasVT As Global.System.Windows.Controls.Canvas

    Friend WithEvents CanvasFlightplan As Global.System.Windows.Controls.Canvas

    Friend WithEvents CanvasTrackline As Global.System.Windows.Controls.Canvas

    Friend WithEvents План_полета_панель_c_кнопками As Global.System.Windows.Controls.StackPanel

    Friend WithEvents lblPlanUpdate As Global.System.Windows.Controls.Label

    Friend WithEvents lblNearestApt As Global.System.Windows.Controls.Label

    Friend WithEvents План_полета_панель As Global.System.Windows.Controls.WrapPanel

    Friend WithEvents ЭкранAPTINFO As Global.System.Windows.Controls.Border

End Class
