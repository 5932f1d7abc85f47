' Holds shared, program-wide references to the main window and SimConnect connection.
Imports Microsoft.FlightSimulator.SimConnect

Module WindowInstances

    Public MainWindowInstance As MainWindow
    Public SimConnectInstance As SimConnect

End Module
