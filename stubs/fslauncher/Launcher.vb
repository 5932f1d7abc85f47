' STAND-IN for fslauncher.dll, the simulator launcher program that the product ships beside the panel
' and that cannot be had. The panel's Запуск_симулятора runs it before it starts the simulator
' itself; this one has nothing to prepare and exits at once.
Module Launcher

    Sub Main()
    End Sub

End Module
