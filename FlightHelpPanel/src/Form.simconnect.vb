' Connects to the flight simulator through the managed SimConnect library, feeds the WPF main
' window's gauges, traffic radar, nearest-airport list and flight-plan profile, and sends control
' events back. Timer_load opens the connection on this form's window and InitDataRequest builds
' the definitions. The library then posts WM_USER_SIMCONNECT, DefWndProc calls ReceiveMessage, and
' the OnRecv handlers store replies in s1, s2 and Traffic. Timer_Plane_icon_anim does the slower
' work after a load pause: saving and rereading FHP.FLT into Waypoints, moving the plane along the
' profile and starting traffic sweeps. Most methods share these fields rather than passing
' arguments.
Imports Microsoft.FlightSimulator.SimConnect
Imports System.Runtime.InteropServices
Imports System.IO
Imports System.Text
Imports System.Windows
Imports System.Windows.Controls
Imports System.Windows.Media
Imports System.Windows.Shapes
Imports System.Windows.Input
''' <summary>
''' The class itself is named SimConnect, so an unqualified SimConnect inside it means this class.
''' SimConnect.StructDefinitions and SimConnect.Event_id therefore refer to the nested enums here,
''' and the library type has to be written out as Microsoft.FlightSimulator.SimConnect.SimConnect.
''' </summary>
Public Class SimConnect
    ''' <summary>
    ''' Request IDs passed to the sim and echoed back in dwRequestID.
    ''' Fsx_simconnect_OnRecvSimobjectData and the by-type handler pick their branch by these
    ''' values, so each ID must stand for one kind of request only.
    ''' </summary>
    Public Enum DataRequests
        Request_aircraft_state = 1
        Request_aircraftposition_state = 2
        Request_traffic = 3
        Request_Airport = 4
        Request_Trimneutral = 5
    End Enum
    ''' <summary>
    ''' Definition IDs used when requesting or writing data. They share the numbers 1 to 4 with
    ''' StructDefinitions, the enum the fields were added and the structs registered under. A
    ''' request by DEFINITION_DATAAIRCRAFT reaches the Struct_dataaircraft definition only because
    ''' both equal 1, so the two enums must be kept in step.
    ''' </summary>
    Public Enum Data_define_id
        DEFINITION_DATAAIRCRAFT = 1
        DEFINITION_POSAIRCRAFT = 2
        DEFINITION_TRAFFIC = 3
        DEFINITION_TRIMNEUTRAL = 4
    End Enum
    ''' <summary>
    ''' Client event IDs. EVENT_Sim is a subscribed system event and the hotkey pair is bound to a
    ''' key combination. The rest are mapped onto named sim events in fsx_simconnect_OnRecvOpen so
    ''' TransmitClientEvent can fire them; a new value needs both a mapping and a group membership.
    ''' </summary>
    Public Enum Event_id
        EVENT_Sim = 1
        EVENT_NAV1_RADIO_SET = 2
        EVENT_ADF1_COMPLETE_SET = 3
        EVENT_ADF2_COMPLETE_SET = 4
        EVENT_PRESS_HOTKEYS = 5
        EVENT_KEYDOWN = 6
        EVENT_PARKING_BRAKES = 7
        EVENT_LANDING_LIGHT = 8
        EVENT_SPOILERS = 9
        EVENT_GEAR = 10
        EVENT_ROTOR_TRIM_DEC = 11
        EVENT_ROTOR_TRIM_INC = 12
        EVENT_ROTOR_TRIM_SET = 13
        EVENT_COLLECTIVE_DECR = 14
        EVENT_COLLECTIVE_INCR = 15
    End Enum

    ''' <summary>
    ''' The single notification group. Its value 1 is also what gets passed as a priority when
    ''' events are sent with GROUPID_IS_PRIORITY.
    ''' </summary>
    Public Enum Group_id
        GROUP0 = 1
    End Enum
    ''' <summary>
    ''' The single input group, which holds the show/hide key binding; it shares the value 1 with
    ''' GROUP0.
    ''' </summary>
    Public Enum Input_id
        INPUT0 = 1
    End Enum
    ''' <summary>
    ''' Keys of the data definitions built in InitDataRequest; Data_define_id carries the matching
    ''' numbers for requests.
    ''' </summary>
    Public Enum StructDefinitions
        Struct_dataaircraft = 1
        Struct_positionaircraft = 2
        Struct_traffic = 3
        Struct_trimneutral = 4
    End Enum
    ''' <summary>
    ''' Layout of one aircraft-data reply. Pack 1 and sequential layout let the library copy the
    ''' sim's block straight in, but only while the fields follow the datum order of
    ''' InitDataRequest. That order is three 256-character strings at datums 0 to 2, then 31 doubles
    ''' registered by Регистрация_переменной from datum 3 on. The same struct is written back by
    ''' SetDataOnSimObject, so its field order also governs what is sent.
    ''' </summary>
    <StructLayout(LayoutKind.Sequential, Pack:=1)>
    Structure Struct_dataaircraft
        ''' <summary>
        ''' ByValTStr with SizeConst 256 gives a fixed 256-character slot, matching the STRING256
        ''' datum type the three strings are registered with.
        ''' </summary>
        <MarshalAs(UnmanagedType.ByValTStr, SizeConst:=256)>
        Public Title As String
        <MarshalAs(UnmanagedType.ByValTStr, SizeConst:=256)>
        Public [ID] As String
        <MarshalAs(UnmanagedType.ByValTStr, SizeConst:=256)>
        Public Category As String
        ''' <summary>
        ''' Each double arrives in the unit named at its registration. Percent variables are on a 0
        ''' to 100 scale, though the throttle code also handles negative values. Times are seconds,
        ''' speeds knots and feet per minute, heading degrees, and booleans come as 0 or 1.
        ''' </summary>
        Public Prop As Double
        Public N1 As Double
        Public EngType As Double
        Public FlapsHandle As Double
        Public FlapsPosition As Double
        Public FlapsNumPosition As Double
        Public Trim_Indicator As Double
        Public Rotor_Trim_Indicator As Double
        Public localtime As Double
        Public Absolutetime As Double
        Public Ground_Velocity As Double
        Public Vertical_speed As Double
        Public Light_Landing As Double
        Public Gear_position As Double
        Public Gear_retractable As Double
        Public Parking_brake As Double
        Public Spoiler As Double
        Public Heading As Double
        Public Index_of_waypoint As Double
        Public Number_of_waypoints As Double
        Public Simrate As Double
        Public Sim_on_ground As Double
        ''' <summary>
        ''' Trim_Position and the four throttle fields are the values this class changes in the
        ''' snapshot before sending the whole struct back.
        ''' </summary>
        Public Trim_Position As Double
        Public Throttle1 As Double
        Public Throttle2 As Double
        Public Throttle3 As Double
        Public Throttle4 As Double
        Public Collective_position As Double
        Public NAV_ACTIVE_FREQUENCY As Double
        Public ADF_ACTIVE_FREQUENCY_1 As Double
        Public ADF_ACTIVE_FREQUENCY_2 As Double
    End Structure
    ''' <summary>
    ''' Position reply in datum order 0 to 3: latitude and longitude in radians, indicated altitude
    ''' in feet and pitch in degrees. It carries no StructLayout attribute, since Visual Basic
    ''' structures default to sequential layout and four doubles need no packing.
    ''' </summary>
    Structure Struct_positionaircraft
        Public Latitude As Double
        Public Longitude As Double
        Public Altitude As Double
        ''' <summary>
        ''' Pitch in degrees; the profile view tilts the plane icon by its negative.
        ''' </summary>
        Public Угол_кабрирования As Double
    End Structure

    ''' <summary>
    ''' One traffic aircraft per reply: eight 256-character strings at datums 0 to 7, then seven
    ''' doubles at 8 to 14, in the order InitDataRequest registers them. Тип, Модель, Рейс and
    ''' Авиакомпания receive ATC TYPE, ATC MODEL, ATC ID and ATC AIRLINE.
    ''' </summary>
    <StructLayout(LayoutKind.Sequential, Pack:=1)>
    Structure Struct_traffic
        <MarshalAs(UnmanagedType.ByValTStr, SizeConst:=256)>
        Public Title As String
        <MarshalAs(UnmanagedType.ByValTStr, SizeConst:=256)>
        Public Тип As String
        <MarshalAs(UnmanagedType.ByValTStr, SizeConst:=256)>
        Public Модель As String
        <MarshalAs(UnmanagedType.ByValTStr, SizeConst:=256)>
        Public Рейс As String
        <MarshalAs(UnmanagedType.ByValTStr, SizeConst:=256)>
        Public Авиакомпания As String
        <MarshalAs(UnmanagedType.ByValTStr, SizeConst:=256)>
        Public FlightNumber As String
        <MarshalAs(UnmanagedType.ByValTStr, SizeConst:=256)>
        Public Departure As String
        <MarshalAs(UnmanagedType.ByValTStr, SizeConst:=256)>
        Public Destination As String
        Public Ground_Velocity As Double
        Public Vertical_speed As Double
        Public Heading As Double
        Public Latitude As Double
        Public Longitude As Double
        Public Altitude As Double
        Public Sim_on_ground As Double

    End Structure
    ''' <summary>
    ''' Single-double reply to the one-off trim-neutral request, in grad units as registered.
    ''' </summary>
    Structure Struct_trimneutral
        Public Trim_Neutral As Double
    End Structure
    ''' <summary>
    ''' The live connection, or Nothing while disconnected. closeConnection disposes and clears it
    ''' and Timer_load_Tick recreates it, so callers that may run while disconnected test it for
    ''' Nothing first.
    ''' </summary>
    Dim fsx_simconnect As Microsoft.FlightSimulator.SimConnect.SimConnect
    ''' <summary>
    ''' s1 is the latest aircraft snapshot, overwritten on each aircraft-data reply. The Set…
    ''' methods edit a few of its fields and send the whole struct back, so any field they do not
    ''' touch goes out with the value last received.
    ''' </summary>
    Dim s1 As Struct_dataaircraft
    ''' <summary>
    ''' s2 is the latest position reply, used for distances, bearings, radar placement, nearest
    ''' airports and the profile. Сим_в_игре treats a latitude or longitude within 0.001 rad of zero
    ''' as no aircraft loaded.
    ''' </summary>
    Dim s2 As Struct_positionaircraft
    ''' <summary>
    ''' s3 holds only the traffic reply being processed; it is copied into a Traffic row at once.
    ''' </summary>
    Dim s3 As Struct_traffic
    ''' <summary>
    ''' s4 holds the trim-neutral reply until its value is copied into s1.Trim_Position.
    ''' </summary>
    Dim s4 As Struct_trimneutral
    Dim Инициализация_Трим_нейтраль As Boolean
    ''' <summary>
    ''' Title of the aircraft the one-time setup block last ran for. Starting empty makes that block
    ''' run on the first reply, and any change of aircraft runs it again.
    ''' </summary>
    Dim StartAircraft As String = ""
    ''' <summary>
    ''' Waypoint count from the previous reply; a difference from the current one is how a new,
    ''' changed or cleared sim flight plan is detected.
    ''' </summary>
    Dim Количество_точек_плана_предыдущее As Integer = 0

    ''' <summary>
    ''' Number of animation-timer ticks to wait after the sim starts running before plan, airport
    ''' and traffic work begins; Тик_SimStart counts up to it.
    ''' </summary>
    Public ReadOnly Пауза_на_время_загрузки_сима As UInt32 = 7
    Public Timer_On As Boolean
    ''' <summary>
    ''' Sim absolute time at which the current timing run started. 0 means no run has started, and
    ''' Время_полета fills it on the next reply.
    ''' </summary>
    Public Начало_отсчета_таймера As Double
    Public Прошедшее_время_полета As Double
    ''' <summary>
    ''' Elapsed seconds banked from earlier runs, so stopping and restarting the timer continues the
    ''' count instead of resetting it.
    ''' </summary>
    Public Прошедшее_время_полета_до_остановки As Double
    ''' <summary>
    ''' Set by the aircraft-data handler when the sim reports a new nonzero waypoint count. It is
    ''' cleared on animation tick 9 once the reread plan file shows a different count.
    ''' </summary>
    Public Изменилось_количество_точек As Boolean
    ''' <summary>
    ''' Folder under the roaming application-data path; the animation timer creates it before asking
    ''' the sim to save the flight into it.
    ''' </summary>
    Public Appfolder As String = Environment.GetEnvironmentVariable("appdata") + "\AlmeTo\FHP\Flight\"
    ''' <summary>
    ''' Flight file the sim writes through FlightSave on tick 8, and that Читаем_план_полета and
    ''' Количество_точек_в_плане_текущее parse.
    ''' </summary>
    Public ReadOnly Файл_плана_полета As String = Appfolder + "FHP.FLT"
    ReadOnly Путь_к_новому_файлу_плана As String = Appfolder + "FHP_.FLT"
    ReadOnly Файл_настроек As String = Environment.GetEnvironmentVariable("appdata") + "\AlmeTo\FHP\FHPsettings.bin"
    ''' <summary>
    ''' WM_USER plus 2, the message the library posts to this form's window when data is waiting.
    ''' The constructor call in Timer_load_Tick and DefWndProc must use the same value.
    ''' </summary>
    Const WM_USER_SIMCONNECT As Integer = &H402
    ''' <summary>
    ''' Next datum ID for the aircraft definition. It starts at 3 because TITLE, ATC ID and CATEGORY
    ''' take datums 0 to 2, and each Регистрация_переменной call takes one more.
    ''' </summary>
    Private Номер_переменной As Integer = 3
    ''' <summary>
    ''' Next datum ID for the traffic definition, shared by the string and double helpers. String
    ''' fields must therefore be registered before the doubles to match Struct_traffic.
    ''' </summary>
    Private Номер_переменной_трафик As Integer = 0
    Private ICAO_ближайшего_аэропорта As String
    Private Широта_ближайшего_аэропорта As Double
    Private Долгота_ближайшего_аэропорта As Double
    Dim Дистанция_до_ближайшего_аэропорта As Double = 1000.0
    ''' <summary>
    ''' Nearby airports, one per row: column 0 the identifier from the data file, 1 the distance in
    ''' nautical miles, 2 the bearing in degrees, both numbers stored as text. Only rows below
    ''' NearestApt_Count are valid.
    ''' </summary>
    Public NearestApt(3000, 3) As String
    ''' <summary>
    ''' Number of valid NearestApt rows; after sorting it is cut to at most 10 for display.
    ''' </summary>
    Dim NearestApt_Count As Integer
    ''' <summary>
    ''' Sent to the sim in metres; the full range is drawn 90 px from the centre.
    ''' </summary>
    Public Радиус_действия_TCAS_nm As Double = 1.0
    ''' <summary>
    ''' Row of Traffic whose details are shown and which gets the '&gt;' cursor; row 0 by default.
    ''' </summary>
    Public Выбранный_объект_трафика As Integer = 0
    ''' <summary>
    ''' Label style for traffic symbols: 1 none, 2 speed, 3 model and speed, 4 ATC ID and route. Any
    ''' other value leaves the label empty.
    ''' </summary>
    Public Выбранный_режим_отображения_информации As Integer = 1
    Public Traffic_count As Integer        'Это количество созданных объектов на экране
    ''' <summary>
    ''' Columns are 0 model, 1 type, 2 title, 3 airline (first four characters), 4 ATC ID, 5 flight
    ''' number, 6 route, 7 altitude ft, 8 ground speed kt, 9 heading, 10 vertical speed, 11
    ''' on-ground flag, 12 distance km and 13 bearing degrees, all as text. Rows 0 to Traffic_count
    ''' − 1 belong to the current sweep.
    ''' </summary>
    Dim Traffic(100, 14) As String         'Это массив, который содержит данные трафика
    ''' <summary>
    ''' Set when any target is drawn red; TCAS() clears it before each sweep.
    ''' </summary>
    Public TCAS_мигание_красным As Boolean
    ''' <summary>
    ''' Minute-hand angle of the flight timer, reused as the starting angle of the top-of-descent
    ''' sectors.
    ''' </summary>
    Dim Угол_минутной_стрелки_для_время_TOD As Double
    ''' <summary>
    ''' Derived in Читаем_план_полета from the highest waypoint altitude and lowered for short
    ''' routes; every profile height is scaled by it.
    ''' </summary>
    Public cruising_altitude As Integer        'от дис-та планирует набор, а затем крейсирует, а затем сразу снижение
    ''' <summary>
    ''' Read from the plan file's cruising_altitude key. A separate blue dashed line marks it when
    ''' it differs from cruising_altitude.
    ''' </summary>
    Public cruising_altitude_ATC As Integer    'запланированная дис-том высота, может быть изменена пилотом самолета
    Public departure_id As String      'Код аэропорта отправления
    Public destination_id As String    'Код аэропорта назначения
    ''' <summary>
    ''' Integer route length in km, used as the horizontal scale. Читаем_план_полета starts it at 1
    ''' and adds the legs, so it is at least 1 when divided by.
    ''' </summary>
    Dim Общая_протяженность_км As Integer = 0       'нужна для рисования на экране плана
    ''' <summary>
    ''' Initial great-circle bearing from row 0 to the last row, which
    ''' Летим_в_направлении_плана_полета compares with the heading.
    ''' </summary>
    Dim Направление_плана_полета As Double = 0
    ''' <summary>
    ''' Pixels per km on the profile: 311 divided by Общая_протяженность_км, so the whole route
    ''' spans 311 px after the 7 px margin.
    ''' </summary>
    Dim Множитель_по_широте As Double               'растягиваем далекие полеты
    ''' <summary>
    ''' Pixels per foot: 70 divided by cruising_altitude, so cruise level is drawn 70 px above the
    ''' baseline.
    ''' </summary>
    Dim Множитель_по_высоте As Double               'растягиваем низколетающие самолеты
    ''' <summary>
    ''' Row 0 is the departure and rows 1 to Waypoint_count follow. Columns are 0 name, 1 latitude,
    ''' 2 longitude, 3 altitude ft, 4 length in km of the leg from the previous row, 5 km from the
    ''' aircraft as last computed. Values are text, converted where used, and the array holds 101
    ''' rows.
    ''' </summary>
    Public Waypoints(100, 5) As String      'в этом массиве весь маршрут точек с широтами и долготами в радианах
    Public Waypoint_count As Integer        'количество точек в маршруте (не включая старт)
    Public Waypoint_count_текущее As Integer    'количество точек в маршруте в FHP.FLT
    ''' <summary>
    ''' The same angle also sets the climb distance in Коррекция_профиля_подъема.
    ''' </summary>
    Dim Угол_снижения As Double = 2.9       'Предполагаемый угол снижения в градусах. Используется для расчёта высоты снижения.
    ''' <summary>
    ''' Row index shared by the climb and descent searches; each search resets it before looping.
    ''' </summary>
    Dim Индекс_найденной_точки As Integer = 0
    Public Профиль_полета_нарисован As Boolean
    ''' <summary>
    ''' Canvas height picked from the row count in Рисуем_профиль_плана_полета.
    ''' </summary>
    Dim Высота_холста As Double
    ''' <summary>
    ''' Label and arrow elements per drawn row, indexed by Waypoint_label_count; the animation tick
    ''' shows one arrow to mark the next row.
    ''' </summary>
    Public Waypoint_label_arr(100)
    Public Waypoint_arrow_arr(100)
    ''' <summary>
    ''' Index of the last label created, −1 so the first one is 0. Читаем_план_полета resets it
    ''' before a redraw.
    ''' </summary>
    Dim Waypoint_label_count As Integer = -1
    ''' <summary>
    ''' Pen position of the profile polyline. Each Линия_плана segment starts here and moves it to
    ''' its end, and Очищаем_экран_от_предыдущего_плана puts it back at (7, 0).
    ''' </summary>
    Dim X1_линии_плана As Integer = 0
    Dim Y1_линии_плана As Integer = 0
    Dim TrackLine_count As Integer = -1
    ''' <summary>
    ''' Previous track point on the profile. A coordinate of 0 counts as no previous point, and a
    ''' sim stop sets the pair to (7, 0).
    ''' </summary>
    Dim X1_TrackLine As Integer
    Dim Y1_TrackLine As Integer
    ''' <summary>
    ''' Dashed verticals, one per row, named VP0, VP1 and so on so the main window can attach
    ''' handlers. Количество_вертикальных_пунктиров is the last used index, −1 when empty.
    ''' </summary>
    Public Вертикальный_пунктир_arr(100)
    Dim Количество_вертикальных_пунктиров As Integer = -1
    ''' <summary>
    ''' Rows after this one get the descending altitude profile.
    ''' </summary>
    Dim Индекс_точки_начала_снижения As Integer         'Индекс точки начала снижения
    ''' <summary>
    ''' Row index of TIMECRUIS; rows before it get the climbing altitude profile.
    ''' </summary>
    Dim Индекс_точки_завешения_набора As Integer        'Индекс точки заверешения набора высоты
    ''' <summary>
    ''' Text naming the case Нахождение_Индекса_следующей_точки_маршрута chose.
    ''' </summary>
    Dim Вариант_положения_самолета_относительно_плана As String
    Dim Индекс_следующей_точки_маршрута As Integer          'Маршрут точка это точка начала снижения, точка окончания набора, просто точка прохождения плана.
    ''' <summary>
    ''' Whole minutes to the top of descent, computed in Расчет_времени_до_точки_начала_снижения.
    ''' </summary>
    Dim Время_до_точки_начала_снижения As Integer
    ''' <summary>
    ''' Number of clock sectors drawn, five per remaining minute, capped at 300.
    ''' </summary>
    Dim Количество_секторов As Integer = 0
    ''' <summary>
    ''' Cycles 0 to 9 once per animation tick; the plan save runs on 8 and the plan and profile
    ''' update on 9.
    ''' </summary>
    Dim Тик As Integer
    ''' <summary>
    ''' Ticks since the sim reported running, counted up to Пауза_на_время_загрузки_сима; a sim stop
    ''' sets it straight to that limit.
    ''' </summary>
    Public Тик_SimStart As Integer
    ''' <summary>
    ''' How many tick-9 checks found the plan file unchanged after a waypoint-count change. Once it
    ''' reaches 15, the save-and-compare cycle stops for that change.
    ''' </summary>
    Public Ждем_что_пользователь_согласует_изменение_плана As Integer
    ''' <summary>
    ''' Next-row index from before the latest change; case 1_2 picks only rows beyond it.
    ''' </summary>
    Dim Предыдущая_точка_маршрута As Integer
    ''' <summary>
    ''' Next-row index seen on the previous tick 9, compared to detect a change.
    ''' </summary>
    Dim Индекс_следующей_точки_маршрута_предыдущего_тика As Integer
    ''' <summary>
    ''' True after Читаем_план_полета has drawn a profile; tick 9 moves the plane only while it is
    ''' set.
    ''' </summary>
    Dim План_полета_нарисован As Boolean
    ''' <summary>
    ''' Set by each aircraft-data reply and cleared by the reconnect timer. Staying False for a
    ''' whole timer interval is how a dead link is noticed.
    ''' </summary>
    Dim Связь_с_симом_есть As Boolean
    ''' <summary>
    ''' Log writes are skipped unless this is True.
    ''' </summary>
    Dim logging As Boolean = False
    Dim Desktop As String = Environment.GetFolderPath(Environment.SpecialFolder.DesktopDirectory)
    Dim Путь_к_логу As String = Desktop & "\FHP_log.log"
    ''' <summary>
    ''' Builds the empty radar first: rings, range labels, the own-aircraft icon and the NO TRAFFIC
    ''' text. It then starts Timer_load, whose tick opens the connection with this form's window
    ''' handle.
    ''' </summary>
    Public Sub New()

        ' Этот вызов является обязательным для конструктора.
        InitializeComponent()

        ' Добавьте все инициализации после вызова InitializeComponent().
        fsx_simconnect = Nothing
        Постоянная_разметка_на_мониторе_TCAS()
        Значок_моего_самолета_TCAS()
        Значение("NO TRAFFIC")

        Timer_load.Enabled = True

    End Sub
    Private Sub ToolStripMenuItem1_Click(sender As Object, e As EventArgs)

        Close()

    End Sub
    ''' <summary>
    ''' Appends one FLOAT64 datum to the aircraft definition under the next datum ID and advances
    ''' the counter. The call order in InitDataRequest therefore decides which Struct_dataaircraft
    ''' field receives each variable. The first call, PROP MAX RPM PERCENT:1, gets datum 3 and lands
    ''' in Prop.
    ''' </summary>
    Public Sub Регистрация_переменной(ByVal Имя As String, ByVal Единицы_измерения As String)
        fsx_simconnect.AddToDataDefinition(SimConnect.StructDefinitions.Struct_dataaircraft, Имя, Единицы_измерения, SIMCONNECT_DATATYPE.FLOAT64, 0, Номер_переменной)
        Номер_переменной += 1
    End Sub
    ''' <summary>
    ''' Appends a 256-character string datum to the traffic definition and advances the shared
    ''' traffic counter.
    ''' </summary>
    Public Sub Регистрация_строковой_переменной_трафик(ByVal Имя As String)
        fsx_simconnect.AddToDataDefinition(SimConnect.StructDefinitions.Struct_traffic, Имя, "", SIMCONNECT_DATATYPE.STRING256, 0, Номер_переменной_трафик)
        Номер_переменной_трафик += 1
    End Sub
    ''' <summary>
    ''' Appends a FLOAT64 traffic datum. It shares the counter with the string helper, so the eight
    ''' strings registered first take datums 0 to 7 and the doubles follow from 8.
    ''' </summary>
    Public Sub Регистрация_переменной_трафик(ByVal Имя As String, ByVal Единицы_измерения As String)
        fsx_simconnect.AddToDataDefinition(SimConnect.StructDefinitions.Struct_traffic, Имя, Единицы_измерения, SIMCONNECT_DATATYPE.FLOAT64, 0, Номер_переменной_трафик)
        Номер_переменной_трафик += 1
    End Sub
    ''' <summary>
    ''' Builds the four data definitions, registers the matching structs and hooks the handlers for
    ''' a freshly created connection. Field order here and in the structs must agree. The periodic
    ''' requests are only issued later, in fsx_simconnect_OnRecvOpen, once the sim reports the
    ''' connection open.
    ''' </summary>
    Private Sub InitDataRequest()

        ' Datums 0 to 2 are added directly here; the helper counter starts at 3 to continue after
        ' them.
        fsx_simconnect.AddToDataDefinition(SimConnect.StructDefinitions.Struct_dataaircraft, "TITLE", "", SIMCONNECT_DATATYPE.STRING256, 0, 0)
        fsx_simconnect.AddToDataDefinition(SimConnect.StructDefinitions.Struct_dataaircraft, "ATC ID", "", SIMCONNECT_DATATYPE.STRING256, 0, 1)
        fsx_simconnect.AddToDataDefinition(SimConnect.StructDefinitions.Struct_dataaircraft, "CATEGORY", "", SIMCONNECT_DATATYPE.STRING256, 0, 2)
        Регистрация_переменной("PROP MAX RPM PERCENT:1", "percent")
        Регистрация_переменной("TURB ENG N1:1", "percent")
        Регистрация_переменной("ENGINE TYPE", "Enum")
        Регистрация_переменной("FLAPS HANDLE PERCENT", "percent")
        Регистрация_переменной("TRAILING EDGE FLAPS LEFT PERCENT", "percent")
        Регистрация_переменной("FLAPS NUM HANDLE POSITIONS", "number")
        Регистрация_переменной("ELEVATOR TRIM INDICATOR", "percent")
        Регистрация_переменной("ROTOR LONGITUDINAL TRIM PCT", "percent")
        Регистрация_переменной("Local Time", "Seconds")
        Регистрация_переменной("Absolute Time", "Seconds")
        Регистрация_переменной("ground velocity", "knots")
        Регистрация_переменной("VERTICAL SPEED", "feet/minute")
        Регистрация_переменной("LIGHT LANDING", "bool")
        Регистрация_переменной("GEAR TOTAL PCT EXTENDED", "percent")
        Регистрация_переменной("IS GEAR RETRACTABLE", "bool")
        Регистрация_переменной("BRAKE PARKING POSITION", "Position")
        Регистрация_переменной("SPOILERS LEFT POSITION", "percent")
        Регистрация_переменной("PLANE HEADING DEGREES TRUE", "degrees")
        Регистрация_переменной("GPS FLIGHT PLAN WP INDEX", "Number")
        Регистрация_переменной("GPS FLIGHT PLAN WP COUNT", "Number")
        Регистрация_переменной("SIMULATION RATE", "Number")
        Регистрация_переменной("SIM ON GROUND", "bool")
        Регистрация_переменной("ELEVATOR TRIM POSITION", "grad")
        Регистрация_переменной("General Eng Throttle Lever Position:1", "percent")
        Регистрация_переменной("General Eng Throttle Lever Position:2", "percent")
        Регистрация_переменной("General Eng Throttle Lever Position:3", "percent")
        Регистрация_переменной("General Eng Throttle Lever Position:4", "percent")
        Регистрация_переменной("COLLECTIVE POSITION", "percent")
        Регистрация_переменной("NAV ACTIVE FREQUENCY:1", "MHz")
        Регистрация_переменной("ADF ACTIVE FREQUENCY:1", "KHz")
        Регистрация_переменной("ADF ACTIVE FREQUENCY:2", "KHz")

        ' A separate one-variable definition, so the neutral trim can be fetched once per aircraft
        ' without touching the main block.
        fsx_simconnect.AddToDataDefinition(SimConnect.StructDefinitions.Struct_trimneutral, "ELEVATOR TRIM NEUTRAL", "grad", SIMCONNECT_DATATYPE.FLOAT64, 0, 0)

        ' Position block, requested per second and kept apart from the per-frame aircraft block.
        fsx_simconnect.AddToDataDefinition(SimConnect.StructDefinitions.Struct_positionaircraft, "PLANE LATITUDE", "Radians", SIMCONNECT_DATATYPE.FLOAT64, 0, 0)
        fsx_simconnect.AddToDataDefinition(SimConnect.StructDefinitions.Struct_positionaircraft, "PLANE LONGITUDE", "Radians", SIMCONNECT_DATATYPE.FLOAT64, 0, 1)
        fsx_simconnect.AddToDataDefinition(SimConnect.StructDefinitions.Struct_positionaircraft, "indicated altitude", "feet", SIMCONNECT_DATATYPE.FLOAT64, 0, 2)
        fsx_simconnect.AddToDataDefinition(SimConnect.StructDefinitions.Struct_positionaircraft, "PLANE PITCH DEGREES", "degrees", SIMCONNECT_DATATYPE.FLOAT64, 0, 3)
        Регистрация_строковой_переменной_трафик("TITLE")
        Регистрация_строковой_переменной_трафик("ATC TYPE")
        Регистрация_строковой_переменной_трафик("ATC MODEL")
        Регистрация_строковой_переменной_трафик("ATC ID")
        Регистрация_строковой_переменной_трафик("ATC AIRLINE")
        Регистрация_строковой_переменной_трафик("ATC FLIGHT NUMBER")
        Регистрация_строковой_переменной_трафик("AI TRAFFIC FROMAIRPORT")
        Регистрация_строковой_переменной_трафик("AI TRAFFIC TOAIRPORT")
        Регистрация_переменной_трафик("ground velocity", "knots")
        Регистрация_переменной_трафик("VERTICAL SPEED", "feet/minute")
        Регистрация_переменной_трафик("PLANE HEADING DEGREES TRUE", "degrees")
        Регистрация_переменной_трафик("PLANE LATITUDE", "Radians")
        Регистрация_переменной_трафик("PLANE LONGITUDE", "Radians")
        Регистрация_переменной_трафик("indicated altitude", "feet")
        Регистрация_переменной_трафик("SIM ON GROUND", "bool")

        ' Registering each struct type lets the library hand back dwData(0) as that struct, which
        ' the handlers then cast directly.
        fsx_simconnect.RegisterDataDefineStruct(Of Struct_dataaircraft)(SimConnect.StructDefinitions.Struct_dataaircraft)
        fsx_simconnect.RegisterDataDefineStruct(Of Struct_positionaircraft)(SimConnect.StructDefinitions.Struct_positionaircraft)
        fsx_simconnect.RegisterDataDefineStruct(Of Struct_traffic)(SimConnect.StructDefinitions.Struct_traffic)
        fsx_simconnect.RegisterDataDefineStruct(Of Struct_trimneutral)(SimConnect.StructDefinitions.Struct_trimneutral)
        ' These handlers are raised from ReceiveMessage inside DefWndProc, so they run on this
        ' form's message thread.
        AddHandler fsx_simconnect.OnRecvOpen, New Microsoft.FlightSimulator.SimConnect.SimConnect.RecvOpenEventHandler(AddressOf fsx_simconnect_OnRecvOpen)
        AddHandler fsx_simconnect.OnRecvQuit, New Microsoft.FlightSimulator.SimConnect.SimConnect.RecvQuitEventHandler(AddressOf fsx_simconnect_OnRecvQuit)
        AddHandler fsx_simconnect.OnRecvException, New Microsoft.FlightSimulator.SimConnect.SimConnect.RecvExceptionEventHandler(AddressOf fsx_simconnect_OnRecvException)
        AddHandler fsx_simconnect.OnRecvEvent, New Microsoft.FlightSimulator.SimConnect.SimConnect.RecvEventEventHandler(AddressOf fsx_simconnect_OnRecvEvent)
        AddHandler fsx_simconnect.OnRecvSimobjectData, New Microsoft.FlightSimulator.SimConnect.SimConnect.RecvSimobjectDataEventHandler(AddressOf Fsx_simconnect_OnRecvSimobjectData)
        AddHandler fsx_simconnect.OnRecvSimobjectDataBytype, New Microsoft.FlightSimulator.SimConnect.SimConnect.RecvSimobjectDataBytypeEventHandler(AddressOf fsx_simconnect_OnRecvSimobjectDataBytype)
        ' Starts the watchdog. Each tick clears Связь_с_симом_есть and re-arms Timer_load if no
        ' aircraft data has set it since the previous tick.
        Timer_восстановление_соединения_с_симом.Enabled = True

    End Sub
    ''' <summary>
    ''' Runs when the sim opens the connection. It starts two periodic requests for the user
    ''' aircraft (object 0), subscribes to the Sim running state, maps client events and puts them
    ''' into GROUP0, then binds the hotkey. The aircraft block comes per visual frame with an
    ''' interval of 5, the position block per second with an interval of 1.
    ''' </summary>
    Private Sub fsx_simconnect_OnRecvOpen(sender As Microsoft.FlightSimulator.SimConnect.SimConnect, data As SIMCONNECT_RECV_OPEN)
        fsx_simconnect.RequestDataOnSimObject(SimConnect.DataRequests.Request_aircraft_state, SimConnect.Data_define_id.DEFINITION_DATAAIRCRAFT, 0, SIMCONNECT_PERIOD.VISUAL_FRAME, SIMCONNECT_DATA_REQUEST_FLAG.DEFAULT, 0, 5, 0)
        fsx_simconnect.RequestDataOnSimObject(SimConnect.DataRequests.Request_aircraftposition_state, SimConnect.Data_define_id.DEFINITION_POSAIRCRAFT, 0, SIMCONNECT_PERIOD.SECOND, SIMCONNECT_DATA_REQUEST_FLAG.DEFAULT, 0, 1, 0)


        ' dwData of this event is 1 when the sim starts running and 0 when it stops;
        ' fsx_simconnect_OnRecvEvent uses it to start or halt the animation timer.
        fsx_simconnect.SubscribeToSystemEvent(Event_id.EVENT_Sim, "Sim")

        ' Maps each client ID to the sim event it fires; the TransmitClientEvent calls further
        ' down rely on these mappings having been made.
        fsx_simconnect.MapClientEventToSimEvent(SimConnect.Event_id.EVENT_NAV1_RADIO_SET, "NAV1_RADIO_SET")
        fsx_simconnect.MapClientEventToSimEvent(SimConnect.Event_id.EVENT_ADF1_COMPLETE_SET, "ADF_COMPLETE_SET")
        fsx_simconnect.MapClientEventToSimEvent(SimConnect.Event_id.EVENT_ADF2_COMPLETE_SET, "ADF2_COMPLETE_SET")
        fsx_simconnect.MapClientEventToSimEvent(SimConnect.Event_id.EVENT_PARKING_BRAKES, "PARKING_BRAKES")
        fsx_simconnect.MapClientEventToSimEvent(SimConnect.Event_id.EVENT_LANDING_LIGHT, "LANDING_LIGHTS_SET")
        fsx_simconnect.MapClientEventToSimEvent(SimConnect.Event_id.EVENT_SPOILERS, "SPOILERS_TOGGLE")
        fsx_simconnect.MapClientEventToSimEvent(SimConnect.Event_id.EVENT_GEAR, "GEAR_TOGGLE")
        fsx_simconnect.MapClientEventToSimEvent(SimConnect.Event_id.EVENT_ROTOR_TRIM_DEC, "ROTOR_LONGITUDINAL_TRIM_DEC")
        fsx_simconnect.MapClientEventToSimEvent(SimConnect.Event_id.EVENT_ROTOR_TRIM_INC, "ROTOR_LONGITUDINAL_TRIM_INC")
        fsx_simconnect.MapClientEventToSimEvent(SimConnect.Event_id.EVENT_ROTOR_TRIM_SET, "ROTOR_LONGITUDINAL_TRIM_SET")
        fsx_simconnect.MapClientEventToSimEvent(SimConnect.Event_id.EVENT_COLLECTIVE_DECR, "COLLECTIVE_DECR")
        fsx_simconnect.MapClientEventToSimEvent(SimConnect.Event_id.EVENT_COLLECTIVE_INCR, "COLLECTIVE_INCR")

        ' Membership in GROUP0 with maskable True. The group's priority is raised to highest in
        ' Регистрация_Нажатия_клавиш_в_симе, which runs right after.
        fsx_simconnect.AddClientEventToNotificationGroup(SimConnect.Group_id.GROUP0, SimConnect.Event_id.EVENT_NAV1_RADIO_SET, True)
        fsx_simconnect.AddClientEventToNotificationGroup(SimConnect.Group_id.GROUP0, SimConnect.Event_id.EVENT_ADF1_COMPLETE_SET, True)
        fsx_simconnect.AddClientEventToNotificationGroup(SimConnect.Group_id.GROUP0, SimConnect.Event_id.EVENT_ADF2_COMPLETE_SET, True)
        fsx_simconnect.AddClientEventToNotificationGroup(SimConnect.Group_id.GROUP0, SimConnect.Event_id.EVENT_PARKING_BRAKES, True)
        fsx_simconnect.AddClientEventToNotificationGroup(SimConnect.Group_id.GROUP0, SimConnect.Event_id.EVENT_LANDING_LIGHT, True)
        fsx_simconnect.AddClientEventToNotificationGroup(SimConnect.Group_id.GROUP0, SimConnect.Event_id.EVENT_SPOILERS, True)
        fsx_simconnect.AddClientEventToNotificationGroup(SimConnect.Group_id.GROUP0, SimConnect.Event_id.EVENT_GEAR, True)
        fsx_simconnect.AddClientEventToNotificationGroup(SimConnect.Group_id.GROUP0, SimConnect.Event_id.EVENT_ROTOR_TRIM_DEC, True)
        fsx_simconnect.AddClientEventToNotificationGroup(SimConnect.Group_id.GROUP0, SimConnect.Event_id.EVENT_ROTOR_TRIM_INC, True)
        fsx_simconnect.AddClientEventToNotificationGroup(SimConnect.Group_id.GROUP0, SimConnect.Event_id.EVENT_ROTOR_TRIM_SET, True)
        fsx_simconnect.AddClientEventToNotificationGroup(SimConnect.Group_id.GROUP0, SimConnect.Event_id.EVENT_COLLECTIVE_DECR, True)
        fsx_simconnect.AddClientEventToNotificationGroup(SimConnect.Group_id.GROUP0, SimConnect.Event_id.EVENT_COLLECTIVE_INCR, True)

        Регистрация_Нажатия_клавиш_в_симе()
    End Sub
    ''' <summary>
    ''' Unbinds the stored key combination from INPUT0 and disables the input group. The main window
    ''' first converts the combination into the sim's input string, which must match the string it
    ''' was bound with. Регистрация_Нажатия_клавиш_в_симе re-enables the group with a new binding.
    ''' </summary>
    Public Sub Удаление_прежнего_сочетания_клавиш(ByVal Сочетание_клавиш As String)
        Dim ВходноеИмя As String = MainWindowInstance.Привидение_сочетания_клавиш_к_понятному_симу(Сочетание_клавиш)

        fsx_simconnect.RemoveInputEvent(SimConnect.Input_id.INPUT0, ВходноеИмя)
        fsx_simconnect.SetInputGroupState(SimConnect.Input_id.INPUT0, 0)  'Deactivating the key

    End Sub
    ''' <summary>
    ''' Binds the saved key combination to the show/hide toggle. EVENT_PRESS_HOTKEYS is mapped to an
    ''' empty name, making it a client-only event, and both hotkey IDs join GROUP0 at highest
    ''' priority. The binding fires EVENT_KEYDOWN when the keys go down and EVENT_PRESS_HOTKEYS when
    ''' they come up. Only the latter is acted on, so one press toggles the window once.
    ''' </summary>
    Public Sub Регистрация_Нажатия_клавиш_в_симе()

        Dim ХочуВызватьЭтуФунциюПриНажатииКлавиш As String = MainWindowInstance.Привидение_сочетания_клавиш_к_понятному_симу(MainWindowInstance.Сохраненное_в_FHP_сочетание_клавиш)
        fsx_simconnect.MapClientEventToSimEvent(SimConnect.Event_id.EVENT_PRESS_HOTKEYS, "")
        fsx_simconnect.AddClientEventToNotificationGroup(SimConnect.Group_id.GROUP0, SimConnect.Event_id.EVENT_PRESS_HOTKEYS, True)
        'Чувствительность к нажатию ВСЕХ клавиш на любой нотбуке, такие как loupedeck и pmdgsimdpr
        fsx_simconnect.AddClientEventToNotificationGroup(SimConnect.Group_id.GROUP0, SimConnect.Event_id.EVENT_KEYDOWN, True)
        fsx_simconnect.SetNotificationGroupPriority(SimConnect.Group_id.GROUP0, Microsoft.FlightSimulator.SimConnect.SimConnect.SIMCONNECT_GROUP_PRIORITY_HIGHEST)

        ' Arguments are group, key string, down event and value, up event and value, maskable.
        ' False lets the key press go on to other clients too.
        fsx_simconnect.MapInputEventToClientEvent(SimConnect.Input_id.INPUT0, ХочуВызватьЭтуФунциюПриНажатииКлавиш, SimConnect.Event_id.EVENT_KEYDOWN, 0, SimConnect.Event_id.EVENT_PRESS_HOTKEYS, 0, False)
        fsx_simconnect.SetInputGroupState(SimConnect.Input_id.INPUT0, 1) 'Значение "1" – группа активна и может принимать события. 
        ' GROUP0 and INPUT0 are both 1, so this sets the priority of input group 1.
        fsx_simconnect.SetInputGroupPriority(SimConnect.Group_id.GROUP0, Microsoft.FlightSimulator.SimConnect.SimConnect.SIMCONNECT_GROUP_PRIORITY_HIGHEST)


    End Sub
    ''' <summary>
    ''' Dispatches the periodic aircraft and position replies and the one-off trim-neutral reply.
    ''' The whole body sits in one Try with an empty Catch. An error in any step drops the rest of
    ''' that reply's updates without notice, and the next reply starts afresh.
    ''' </summary>
    Private Sub Fsx_simconnect_OnRecvSimobjectData(ByVal sender As Microsoft.FlightSimulator.SimConnect.SimConnect, ByVal data As SIMCONNECT_RECV_SIMOBJECT_DATA)
        Try
            Select Case CType(data.dwRequestID, DataRequests)

                Case DataRequests.Request_aircraft_state

                    ' The cast works because this struct type was registered for the definition in
                    ' InitDataRequest.
                    s1 = CType(data.dwData(0), Struct_dataaircraft)
                    ' Indicator symbols get full opacity when the state is on and 0.05 or 0.07
                    ' when off, so a dimmed symbol stays faintly visible.
                    If (s1.Parking_brake = 1) Then
                        MainWindowInstance.ТранспPKGBRK.Opacity = 1
                    Else
                        MainWindowInstance.ТранспPKGBRK.Opacity = 0.07
                    End If
                    ' The gear light needs Gear_position to equal exactly 1 and a nonzero
                    ' retractable flag; fixed-gear aircraft keep it dimmed.
                    If (s1.Gear_position = 1) And s1.Gear_retractable Then
                        MainWindowInstance.ТранспGEAR.Opacity = 1
                    Else
                        MainWindowInstance.ТранспGEAR.Opacity = 0.05
                    End If
                    If (s1.Light_Landing = 1) Then
                        MainWindowInstance.ТранспLIGHT.Opacity = 1
                    Else
                        MainWindowInstance.ТранспLIGHT.Opacity = 0.05
                    End If
                    ' Any positive spoiler position lights the speed-brake symbol.
                    If (s1.Spoiler > 0) Then
                        MainWindowInstance.ТранспSPDBRK.Opacity = 1
                    Else
                        MainWindowInstance.ТранспSPDBRK.Opacity = 0.07
                    End If
                    ' Category is compared as exact text, so only Airplane and Helicopter drive
                    ' the throttle and trim gauges; any other category leaves them as they were.
                    If s1.Category = "Airplane" Then
                        MainWindowInstance.lblThrottle.Text = CInt(s1.Throttle1) & "%"
                        MainWindowInstance.ThrottleSlider.Value = CInt(s1.Throttle1)

                        MainWindowInstance.ThrottleSliderGraph.Value = CInt(s1.Throttle1)

                        ' The band's end follows engine output: types 0, 3 and 5 use propeller RPM
                        ' percent and type 1 uses N1, each minus 4. N1 at 85 sets the end at 81,
                        ' and other types leave it unchanged.
                        Select Case s1.EngType
                            Case 0, 3, 5
                                MainWindowInstance.ThrottleSliderGraph.SelectionEnd = s1.Prop - 4
                            Case 1
                                MainWindowInstance.ThrottleSliderGraph.SelectionEnd = s1.N1 - 4
                        End Select
                        ' The reverse button's look changes only on a transition. A negative lever
                        ' while reverse is off switches it on, and a lever at 0 or more while
                        ' reverse is on switches it off, so each effect runs once per crossing.
                        If s1.Throttle1 >= 0 And MainWindowInstance.Реверс_включен Then
                            MainWindowInstance.Эффект_отключения_кнопки_реверса()
                        End If
                        If s1.Throttle1 < 0 And Not MainWindowInstance.Реверс_включен Then
                            MainWindowInstance.Эффект_включения_кнопки_реверса()
                        End If

                        ' Below 0 (reverse) or above 90 percent, the graph uses the red template
                        ' and red label; 95 turns red and 50 stays white.
                        If s1.Throttle1 < 0 Or s1.Throttle1 > 90 Then
                            MainWindowInstance.ThrottleSliderGraph.Template = MainWindowInstance.FindResource("SliderThrottleReversTemplate")
                            MainWindowInstance.lblThrottleSliderGraph.Foreground = New SolidColorBrush(Colors.Red)
                            MainWindowInstance.lblThrottleSliderGraph.BorderBrush = New SolidColorBrush(Colors.Red)
                        Else
                            MainWindowInstance.ThrottleSliderGraph.Template = MainWindowInstance.FindResource("SliderThrottleTemplate")
                            MainWindowInstance.lblThrottleSliderGraph.Foreground = New SolidColorBrush(Colors.White)
                            MainWindowInstance.lblThrottleSliderGraph.BorderBrush = New SolidColorBrush(Colors.White)
                        End If
                    End If
                    ' Helicopters show the collective as the throttle; ThrottleSlider itself is
                    ' not moved here.
                    If s1.Category = "Helicopter" Then
                        MainWindowInstance.lblThrottle.Text = CInt(s1.Collective_position) & "%"
                        MainWindowInstance.ThrottleSliderGraph.Value = CInt(s1.Collective_position)
                        MainWindowInstance.ThrottleSliderGraph.SelectionEnd = s1.Collective_position - 4

                    End If
                    If s1.Category = "Airplane" Then

                        MainWindowInstance.lblTrim.Text = CInt(s1.Trim_Indicator)
                        ' The trim slider runs opposite to the indicator, so 20 sets the slider to
                        ' 80. The trim wheel image moves 3.5 px per unit, which is 70 px down for
                        ' 20.
                        MainWindowInstance.TrimSlider.Value = 100 - s1.Trim_Indicator
                        MainWindowInstance.Колесо_триммера.RenderTransform = New TranslateTransform(0, s1.Trim_Indicator * 3.5)
                    End If
                    If s1.Category = "Helicopter" Then
                        MainWindowInstance.lblTrim.Text = CInt(s1.Rotor_Trim_Indicator)
                        MainWindowInstance.TrimSlider.Value = 100 - s1.Rotor_Trim_Indicator
                        MainWindowInstance.Колесо_триммера.RenderTransform = New TranslateTransform(0, s1.Rotor_Trim_Indicator * 3.5)
                    End If
                    '==================================================================================================
                    If StartAircraft <> s1.Title Then
                        ' One-time setup per aircraft. Airplanes ask once for the neutral trim,
                        ' whose reply sets the trim band; helicopters get a band around an assumed
                        ' neutral of 0.
                        If s1.Category = "Airplane" Then
                            fsx_simconnect.RequestDataOnSimObject(DataRequests.Request_Trimneutral, Data_define_id.DEFINITION_TRIMNEUTRAL, 0, SIMCONNECT_PERIOD.ONCE, 0, 0, 0, 0)
                        End If
                        If s1.Category = "Helicopter" Then
                            ' Only the local snapshot is zeroed to place the band: 100 − 0 − 15 −
                            ' 4 gives a start of 81 and 100 − 0 + 15 − 6 an end of 109. The next
                            ' reply overwrites the field.
                            s1.Rotor_Trim_Indicator = 0
                            MainWindowInstance.TrimSlider.SelectionStart = 100 - s1.Rotor_Trim_Indicator - 15 - 4
                            MainWindowInstance.TrimSlider.SelectionEnd = 100 - s1.Rotor_Trim_Indicator + 15 - 6
                        End If
                        Try
                            ' Ticks fall every 100 ÷ positions percent, so 4 handle positions give
                            ' 25 % steps. A count of 0 skips the division and leaves the spacing
                            ' as it was.
                            If s1.FlapsNumPosition > 0 Then
                                MainWindowInstance.FlapsSlider.TickFrequency = 100 / s1.FlapsNumPosition
                            End If
                        Catch ex As Exception
                        End Try
                        ' Engine types 0, 3 and 5 get the reverse button disabled; every other
                        ' type enables it.
                        If s1.EngType = 0 Or s1.EngType = 3 Or s1.EngType = 5 Then
                            MainWindowInstance.Кнопка_Реверс.IsEnabled = False
                        Else
                            MainWindowInstance.Кнопка_Реверс.IsEnabled = True
                        End If
                        ' Recording the title keeps this block from running again until the
                        ' aircraft changes.
                        StartAircraft = s1.Title
                    End If
                    '=================ВЕРТИКАЛЬНАЯ СКОРОСТЬ=========================================================
                    MainWindowInstance.lblVS.Text = Math.Round(s1.Vertical_speed)
                    ' The VS slider's centre is 40 and each unit is 100 ft/min, so 1500 ft/min
                    ' gives 55 and −800 gives 32.
                    MainWindowInstance.VSSlider.Value = 40 + s1.Vertical_speed / 100
                    '===============================================================================================
                    MainWindowInstance.lblFlaps.Text = CInt(s1.FlapsPosition) & "%"
                    ' The flaps slider runs inverted, so a handle at 30 % sets 69. The band spans
                    ' from 96 − actual flap percent up to 96, so 30 % actual fills 66 to 96.
                    MainWindowInstance.FlapsSlider.Value = 100 - s1.FlapsHandle - 1
                    MainWindowInstance.FlapsSlider.SelectionEnd = 96
                    MainWindowInstance.FlapsSlider.SelectionStart = 96 - s1.FlapsPosition
                    ' A changed waypoint count from the sim. Zero means the plan was cleared: the
                    ' profile screen gives way to airport info and the plan is emptied. Any other
                    ' value flags the change for tick 9 and snapshots the current row count for
                    ' comparison with the file the sim will save.
                    If s1.Number_of_waypoints <> Количество_точек_плана_предыдущее Then
                        If s1.Number_of_waypoints = 0 Then
                            MainWindowInstance.ЭкранVT.Visibility = Visibility.Collapsed
                            MainWindowInstance.ЭкранAPTINFO.Visibility = Visibility.Visible
                            Waypoint_count = 0
                        Else
                            Изменилось_количество_точек = True
                            Waypoint_count_текущее = Waypoint_count
                            Ждем_что_пользователь_согласует_изменение_плана = 0
                        End If
                    End If
                    Количество_точек_плана_предыдущее = s1.Number_of_waypoints
                    Время_полета()
                    ' The simulation-rate label appears only when the rate is not 1, but its text,
                    ' such as x4, is refreshed on every reply.
                    If s1.Simrate <> 1 Then
                        MainWindowInstance.TextBlockSimrate.Visibility = Visibility.Visible
                    Else
                        MainWindowInstance.TextBlockSimrate.Visibility = Visibility.Hidden
                    End If
                    MainWindowInstance.TextBlockSimrate.Text = "x" & s1.Simrate
                    Связь_с_симом_есть = True
                ' Every position reply recomputes the top-of-descent countdown from the new s2.
                Case DataRequests.Request_aircraftposition_state
                    s2 = CType(data.dwData(0), Struct_positionaircraft)
                    Расчет_времени_до_точки_начала_снижения()
                ' Reply to the one-off request. The neutral value becomes the trim position and
                ' the whole s1 snapshot is written back, which also resends every other settable
                ' field with its last received value.
                Case DataRequests.Request_Trimneutral
                    s4 = CType(data.dwData(0), Struct_trimneutral)
                    s1.Trim_Position = s4.Trim_Neutral
                    If fsx_simconnect IsNot Nothing Then
                        fsx_simconnect.SetDataOnSimObject(Data_define_id.DEFINITION_DATAAIRCRAFT, 0, 0, s1)
                    End If
                    ' The band reaches 15 either way around the current indicator, shifted by −4
                    ' and −6, so an indicator of 10 gives 71 to 99.
                    MainWindowInstance.TrimSlider.SelectionStart = 100 - s1.Trim_Indicator - 15 - 4
                    MainWindowInstance.TrimSlider.SelectionEnd = 100 - s1.Trim_Indicator + 15 - 6
            End Select
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Rebuilds the nearest-airport table around s2. Each file line starting with AP; is split on
    ''' semicolons: field 1 is the identifier, fields 3 and 4 latitude and longitude in degrees.
    ''' Airports inside 0.1 rad of latitude and 0.2 rad of longitude get distance and bearing. The
    ''' list is bubble-sorted by distance and the nearest 10 are shown. If the file is missing, the
    ''' previous count and rows are shown again.
    ''' </summary>
    Public Sub Заполняем_массив_NearestApt_из_ARPT_RWY()

        Dim Місце_у_масиві As Integer
        Dim Значение_переменной_1 As String
        Dim Значение_переменной_2 As String
        Dim Значение_переменной_3 As String

        If File.Exists(MainWindowInstance.файл_ARPT_DATA) Then

            NearestApt_Count = 0
            ' Array.Clear counts elements of the flattened array, so 3000 elements span the first
            ' 750 four-column rows. Rows at NearestApt_Count and above are not read later in this
            ' method.
            Array.Clear(NearestApt, 0, 3000)
            '-----------------Ограничение поиска в массиве ARPT_RWY---------------------
            '200 nm - это примерно 0.1 радиан в широте и 0.2 в долготе
            Dim Радиус = 0.1

            Using sr As New StreamReader(MainWindowInstance.файл_ARPT_DATA)
                Do While sr.Peek <> -1
                    Dim ReadLineS As String = sr.ReadLine()
                    If ReadLineS.StartsWith("AP;") Then
                        Dim tempval As String() = ReadLineS.Split(";")
                        Dim Переменная_1 As String = Trim(tempval(1))
                        ' SimConnectInstance is set to this form in SimConnect_Load, so this calls
                        ' the degree-to-radian helper below.
                        Dim Переменная_2 As Double = SimConnectInstance.градусы_в_радианы(Val(Trim(tempval(3))))
                        Dim Переменная_3 As Double = SimConnectInstance.градусы_в_радианы(Val(Trim(tempval(4))))

                        ' Cheap box test before any trigonometry. With the aircraft at 0.900 rad
                        ' latitude, an airport at 0.950 passes (0.05 < 0.1) and one at 1.010 is
                        ' skipped.
                        If Math.Abs(s2.Latitude - Переменная_2) < Радиус And Math.Abs(s2.Longitude - Переменная_3) < Радиус * 2 Then
                            NearestApt(NearestApt_Count, 0) = Переменная_1
                            ' Haversine km times 0.539957 gives nautical miles, so 100 km becomes
                            ' 54.0 nm.
                            NearestApt(NearestApt_Count, 1) = Дистанция(s2.Latitude, s2.Longitude, Переменная_2, Переменная_3) * 0.539957 'Nm
                            NearestApt(NearestApt_Count, 2) = Курс_на_точку(s2.Latitude, s2.Longitude, Переменная_2, Переменная_3)
                            NearestApt_Count += 1
                        End If
                    End If
                Loop
            End Using
        End If


        ' Bubble sort by the numeric value of column 1, ascending, swapping all three columns
        ' together so each row stays intact. After pass k, the k largest distances sit at the end.
        For Місце_у_масиві = NearestApt_Count - 1 To 1 Step -1
            For Внутренний_цикл = 0 To Місце_у_масиві - 1
                If Val(NearestApt(Внутренний_цикл, 1)) > Val(NearestApt(Внутренний_цикл + 1, 1)) Then
                    Значение_переменной_1 = NearestApt(Внутренний_цикл, 0)
                    Значение_переменной_2 = NearestApt(Внутренний_цикл, 1)
                    Значение_переменной_3 = NearestApt(Внутренний_цикл, 2)
                    NearestApt(Внутренний_цикл, 0) = NearestApt(Внутренний_цикл + 1, 0)
                    NearestApt(Внутренний_цикл, 1) = NearestApt(Внутренний_цикл + 1, 1)
                    NearestApt(Внутренний_цикл, 2) = NearestApt(Внутренний_цикл + 1, 2)
                    NearestApt(Внутренний_цикл + 1, 0) = Значение_переменной_1
                    NearestApt(Внутренний_цикл + 1, 1) = Значение_переменной_2
                    NearestApt(Внутренний_цикл + 1, 2) = Значение_переменной_3
                End If
            Next
        Next

        ' Lists of more than 10 entries are cut to 10; 10 or fewer are shown in full.
        If NearestApt_Count > 10 Then
            NearestApt_Count = 10
        End If

        MainWindowInstance.Ячейка_шапки(290, "NEAREST AIRPORTS")
        For Местоположение = 0 To NearestApt_Count - 1
            ' Each row reads identifier, distance to one decimal and rounded bearing, so 12.34 nm
            ' at 86.6° shows as 12.3 nm and 87°.
            MainWindowInstance.Ячейка_Ближайшие_аэропорты(NearestApt(Местоположение, 0), "  :      " & Format(Val(NearestApt(Местоположение, 1)), "0.0") & " nm    " & Math.Round(Val(NearestApt(Местоположение, 2))) & "° ")
        Next
    End Sub
    ''' <summary>
    ''' Receives one message per aircraft found by TCAS() within the radius. Each message adds at
    ''' most one Traffic row, then rebuilds the whole radar from every row gathered so far, so the
    ''' picture grows as replies come in. Work is skipped while the radar is hidden. Rows are added
    ''' only after the load pause, and only while Сим_в_игре reports a valid position.
    ''' </summary>
    Private Sub fsx_simconnect_OnRecvSimobjectDataBytype(sender As Microsoft.FlightSimulator.SimConnect.SimConnect, data As SIMCONNECT_RECV_SIMOBJECT_DATA_BYTYPE)

        If MainWindowInstance.ЭкранTCAS.Visibility <> Visibility.Visible Then
            Exit Sub
        End If

        ' Тик_SimStart reaches Пауза_на_время_загрузки_сима (7) only after the load pause, so a
        ' value above 6 means the pause is over.
        If Тик_SimStart > Пауза_на_время_загрузки_сима - 1 And Сим_в_игре() Then
            Try
                Select Case CType(data.dwRequestID, DataRequests)
                    Case DataRequests.Request_traffic

                        s3 = CType(data.dwData(0), Struct_traffic)
                        ' Skips our own aircraft, matched by equal ATC ID, and any aircraft
                        ' without an ATC ID.
                        If Not (s1.ID = s3.Рейс Or s3.Рейс = "") Then
                            ' Strips the localization wrapper from model and type text, so
                            ' TT:ATCCOM.AC_MODEL_B738.0.text becomes B738; plain names pass
                            ' through unchanged.
                            Traffic(Traffic_count, 0) = s3.Модель.Replace("TT:ATCCOM.AC_MODEL ", "").Replace("TT:ATCCOM.AC_MODEL_", "").Replace(".0.text", "").Replace("$$:", "")
                            Traffic(Traffic_count, 1) = s3.Тип.Replace("TT:ATCCOM.ATC_NAME ", "").Replace("TT:ATCCOM.ATC_NAME_", "").Replace(".0.text", "").Replace("$$:", "")
                            Traffic(Traffic_count, 2) = s3.Title
                            Traffic(Traffic_count, 3) = Strings.Left(s3.Авиакомпания, 4)
                            Traffic(Traffic_count, 4) = s3.Рейс
                            Traffic(Traffic_count, 5) = s3.FlightNumber
                            ' Route is departure-destination, or just the departure when no
                            ' destination is set.
                            If s3.Destination = "" Then
                                Traffic(Traffic_count, 6) = s3.Departure
                            Else
                                Traffic(Traffic_count, 6) = s3.Departure & "-" & s3.Destination
                            End If
                            ' Numbers are stored as text in the string array and converted back
                            ' where drawn.
                            Traffic(Traffic_count, 7) = s3.Altitude
                            Traffic(Traffic_count, 8) = s3.Ground_Velocity
                            Traffic(Traffic_count, 9) = s3.Heading
                            Traffic(Traffic_count, 10) = s3.Vertical_speed
                            Traffic(Traffic_count, 11) = s3.Sim_on_ground
                            ' Distance in km and bearing in degrees from our position s2 to the
                            ' target.
                            Traffic(Traffic_count, 12) = Дистанция(Val(s2.Latitude), Val(s2.Longitude), Val(s3.Latitude), Val(s3.Longitude))
                            Traffic(Traffic_count, 13) = Курс_на_точку(Val(s2.Latitude), Val(s2.Longitude), Val(s3.Latitude), Val(s3.Longitude))
                            Traffic_count += 1
                        End If
                End Select
            Catch ex As Exception
            End Try
        End If
        ' The canvas is cleared and redrawn from scratch each time, so the fixed markings go back
        ' on first.
        If MainWindowInstance.TCAS_monitor.Children.Count > 0 Then
            MainWindowInstance.TCAS_monitor.Children.Clear()
        End If
        If MainWindowInstance.Подробно_о_трафике.Children.Count > 0 Then
            MainWindowInstance.Подробно_о_трафике.Children.Clear()
        End If
        Постоянная_разметка_на_мониторе_TCAS()
        Dim Местоположение_в_массиве As Integer
        If Traffic_count <> 0 Then
            For Местоположение_в_массиве = 0 To Traffic_count - 1
                Рисование_объекта_трафика(Местоположение_в_массиве)
            Next
            Подробная_информация_о_трафике(Выбранный_объект_трафика)
            Try
                ' Errors from the blink animation are swallowed so they cannot stop the
                ' own-aircraft icon below from being drawn.
                MainWindowInstance.Анимация_мигания_красным_TCAS()
            Catch ex As Exception
            End Try
        Else
            Значение("NO TRAFFIC")
            ' With no rows, the detail panel says NO TRAFFIC and the select button drops its
            ' count.
            MainWindowInstance.TrafSelect.Text = "SELECT"
        End If
        Значок_моего_самолета_TCAS()
    End Sub
    ''' <summary>
    ''' Own-aircraft symbol: a pink 10 px square at left 100 and top 90. It is re-added after every
    ''' redraw because the canvas is cleared each time.
    ''' </summary>
    Public Sub Значок_моего_самолета_TCAS()
        Dim Значок_моего_самолета_TCAS As New Shapes.Path
        Значок_моего_самолета_TCAS.Data = MainWindowInstance.FindResource("Plane_icon2_Geometry")
        Значок_моего_самолета_TCAS.Fill = New SolidColorBrush(Color.FromRgb(251, 117, 233))
        Значок_моего_самолета_TCAS.Width = 10
        Значок_моего_самолета_TCAS.Height = 10
        Значок_моего_самолета_TCAS.Stretch = Stretch.Fill
        Значок_моего_самолета_TCAS.SnapsToDevicePixels = False
        Canvas.SetLeft(Значок_моего_самолета_TCAS, 100)
        Canvas.SetTop(Значок_моего_самолета_TCAS, 90)
        MainWindowInstance.TCAS_monitor.Children.Add(Значок_моего_самолета_TCAS)
    End Sub
    ''' <summary>
    ''' Draws two range rings, both centred on (105, 95). The inner one, 90 px across, marks half
    ''' range; the outer one, 180 px across, matches the 90 px full-range radius
    ''' Рисование_объекта_трафика uses. Z-index −2 puts them under targets, apart from parked ones
    ''' that share −2.
    ''' </summary>
    Public Sub Постоянная_разметка_на_мониторе_TCAS()
        Dim Ellipse_Original As New Ellipse
        Ellipse_Original.Stroke = New SolidColorBrush(Color.FromRgb(30, 46, 73))
        Ellipse_Original.Width = 90
        Ellipse_Original.Height = 90
        Ellipse_Original.SnapsToDevicePixels = False
        Canvas.SetLeft(Ellipse_Original, 60)
        Canvas.SetTop(Ellipse_Original, 50)
        Panel.SetZIndex(Ellipse_Original, -2)
        MainWindowInstance.TCAS_monitor.Children.Add(Ellipse_Original)

        Dim Ellipse_Double_Radius As New Ellipse
        Ellipse_Double_Radius.Stroke = New SolidColorBrush(Color.FromRgb(30, 46, 73))
        Ellipse_Double_Radius.Width = 180
        Ellipse_Double_Radius.Height = 180
        Ellipse_Double_Radius.SnapsToDevicePixels = False
        Canvas.SetLeft(Ellipse_Double_Radius, 15)
        Canvas.SetTop(Ellipse_Double_Radius, 5)
        Panel.SetZIndex(Ellipse_Double_Radius, -2)
        MainWindowInstance.TCAS_monitor.Children.Add(Ellipse_Double_Radius)

        Индикация_диапазона_TCAS(Радиус_действия_TCAS_nm)

    End Sub
    ''' <summary>
    ''' Adds four range numbers: half the range at the inner ring's left and right edges and the
    ''' full range at the outer ring's edges. A 1 nm range shows 0.5 and 1, in the current culture's
    ''' decimal format. The ByRef value is only read.
    ''' </summary>
    Public Sub Индикация_диапазона_TCAS(ByRef Значение As Double)

        Dim Дистанция_вверх As New System.Windows.Controls.TextBlock
        Дистанция_вверх.FontSize = 8
        Дистанция_вверх.Foreground = New System.Windows.Media.SolidColorBrush(Color.FromRgb(94, 118, 158))
        Дистанция_вверх.Background = New System.Windows.Media.SolidColorBrush(Color.FromRgb(16, 20, 33))
        Дистанция_вверх.TextAlignment = TextAlignment.Center
        Дистанция_вверх.Width = 15
        Дистанция_вверх.Text = Значение / 2
        ' Left 53 puts the 15 px label over the inner ring's left edge at 60; the outer-ring
        ' labels use 8 against that ring's edge at 15.
        Canvas.SetLeft(Дистанция_вверх, 53)
        Canvas.SetTop(Дистанция_вверх, 90)
        Panel.SetZIndex(Дистанция_вверх, -2)
        MainWindowInstance.TCAS_monitor.Children.Add(Дистанция_вверх)

        Dim Дистанция_вниз As New System.Windows.Controls.TextBlock
        Дистанция_вниз.FontSize = 8
        Дистанция_вниз.Foreground = New System.Windows.Media.SolidColorBrush(Color.FromRgb(94, 118, 158))
        Дистанция_вниз.Background = New System.Windows.Media.SolidColorBrush(Color.FromRgb(16, 20, 33))
        Дистанция_вниз.TextAlignment = TextAlignment.Center
        Дистанция_вниз.Width = 15
        Дистанция_вниз.Text = Значение / 2
        Canvas.SetRight(Дистанция_вниз, 53)
        Canvas.SetTop(Дистанция_вниз, 90)
        Panel.SetZIndex(Дистанция_вниз, -2)
        MainWindowInstance.TCAS_monitor.Children.Add(Дистанция_вниз)

        Dim Дистанция_налево As New System.Windows.Controls.TextBlock
        Дистанция_налево.FontSize = 8
        Дистанция_налево.Foreground = New System.Windows.Media.SolidColorBrush(Color.FromRgb(94, 118, 158))
        Дистанция_налево.Background = New System.Windows.Media.SolidColorBrush(Color.FromRgb(16, 20, 33))
        Дистанция_налево.TextAlignment = TextAlignment.Center
        Дистанция_налево.Width = 14
        Дистанция_налево.Text = Значение
        Canvas.SetLeft(Дистанция_налево, 8)
        Canvas.SetTop(Дистанция_налево, 90)
        Panel.SetZIndex(Дистанция_налево, -2)
        MainWindowInstance.TCAS_monitor.Children.Add(Дистанция_налево)

        Dim Дистанция_направо As New System.Windows.Controls.TextBlock
        Дистанция_направо.FontSize = 8
        Дистанция_направо.Foreground = New System.Windows.Media.SolidColorBrush(Color.FromRgb(94, 118, 158))
        Дистанция_направо.Background = New System.Windows.Media.SolidColorBrush(Color.FromRgb(16, 20, 33))
        Дистанция_направо.TextAlignment = TextAlignment.Center
        Дистанция_направо.Width = 14
        Дистанция_направо.Text = Значение
        Canvas.SetRight(Дистанция_направо, 8)
        Canvas.SetTop(Дистанция_направо, 90)
        Panel.SetZIndex(Дистанция_направо, -2)
        MainWindowInstance.TCAS_monitor.Children.Add(Дистанция_направо)

    End Sub
    ''' <summary>
    ''' Fills the detail panel for one Traffic row and shows its position in the select button, e.g.
    ''' SELECT (2/5) for row 1 of 5. Flight level is altitude ÷ 100 rounded, so 35 040 ft gives 350.
    ''' Distance is shown in nautical miles, 10 km as 5.4 nm.
    ''' </summary>
    Public Sub Подробная_информация_о_трафике(ByVal Индекс As Integer)
        MainWindowInstance.TrafSelect.Text = "SELECT (" & Индекс + 1 & "/" & Traffic_count & ")"
        Заголовок("ID: ")
        Значение(Traffic(Индекс, 4))
        Разделительная_линия()
        Разделительная_линия()
        Заголовок("Model:")
        Значение(Traffic(Индекс, 1) & vbCrLf & Traffic(Индекс, 2))
        Разделительная_линия()
        Разделительная_линия()
        Заголовок("Route: ")
        Значение(Traffic(Индекс, 6))
        Разделительная_линия()
        Заголовок("FL: ")
        Значение(CInt(Traffic(Индекс, 7) / 100))
        Разделительная_линия()
        Заголовок("GS: ")
        Значение(CInt(Traffic(Индекс, 8)) & " kt")
        '===============================================================
        Разделительная_линия()
        Заголовок("Dist: ")
        Значение(Format(Traffic(Индекс, 12) * 0.539957, "0.0") & " nm")
    End Sub
    ''' <summary>
    ''' Appends a small grey caption to the detail panel; the value and spacer helpers append after
    ''' it, so call order is display order.
    ''' </summary>
    Public Sub Заголовок(ByVal Текст As String)
        Dim Заголовок As New TextBlock
        Заголовок.FontSize = 8
        Заголовок.Foreground = New SolidColorBrush(Color.FromRgb(94, 118, 158))
        Заголовок.Text = Текст
        MainWindowInstance.Подробно_о_трафике.Children.Add(Заголовок)
    End Sub
    ''' <summary>
    ''' Appends a white value line that wraps within the panel width.
    ''' </summary>
    Public Sub Значение(ByVal Текст As String)
        Dim Значение As New TextBlock
        Значение.FontSize = 8
        Значение.Foreground = New SolidColorBrush(Colors.White)
        Значение.Text = Текст
        Значение.TextWrapping = TextWrapping.WrapWithOverflow
        MainWindowInstance.Подробно_о_трафике.Children.Add(Значение)
    End Sub
    ''' <summary>
    ''' A zero-thickness line serves as an invisible spacer, 52 px wide with 2 px margins above and
    ''' below; two in a row leave a larger gap.
    ''' </summary>
    Public Sub Разделительная_линия()
        Dim Разделительная_линия As New Line
        Разделительная_линия.StrokeThickness = 0
        Разделительная_линия.X1 = 0
        Разделительная_линия.Y1 = 0
        Разделительная_линия.X2 = 52
        Разделительная_линия.Y2 = 0
        Разделительная_линия.Margin = New Thickness(0, 2, 0, 2)
        Разделительная_линия.SnapsToDevicePixels = False
        MainWindowInstance.Подробно_о_трафике.Children.Add(Разделительная_линия)
    End Sub
    ''' <summary>
    ''' Starts a traffic sweep. The count and red-alert flag are reset, then the sim is asked for
    ''' every aircraft within the radius, and the by-type handler adds one row per reply. The
    ''' animation tick calls it on every tick while the radar is visible.
    ''' </summary>
    Public Sub TCAS()
        ' Radius in whole metres: 1 nm gives 1852 and 2.5 nm gives 4630.
        Dim Фильтровка As Integer = Радиус_действия_TCAS_nm * 1852
        Traffic_count = 0
        TCAS_мигание_красным = False
        Try
            If fsx_simconnect IsNot Nothing Then
                fsx_simconnect.RequestDataOnSimObjectType(DataRequests.Request_traffic, Data_define_id.DEFINITION_TRAFFIC, Фильтровка, SIMCONNECT_SIMOBJECT_TYPE.AIRCRAFT)
            End If
        Catch ex As Exception
        End Try
    End Sub
    ''' <summary>
    ''' Draws one Traffic row. It picks symbol, colour and stacking from ground speed, distance and
    ''' altitude difference. It then adds an invisible click target, the selection cursor, a heading
    ''' stub, a climb or descent arrow, the altitude-difference text and a mode-dependent label. All
    ''' of it sits in one Try with an empty Catch, so a bad row draws partly or not at all.
    ''' </summary>
    Public Sub Рисование_объекта_трафика(Индекс As Integer)
        ' Pixels from centre to the full-range edge; the same as the outer ring's radius.
        Dim Высота_шкалы_TCAS_в_пикселах As Integer = 90
        ' The range in km, unrounded, so 1 nm is 1.852 km. With 90 px, the scale is then about
        ' 48.6 px per km.
        Dim Множитель_TCAS As Double = Радиус_действия_TCAS_nm * 1.852
        Dim Мастштаб As Double = Высота_шкалы_TCAS_в_пикселах / Множитель_TCAS
        ' Bearing relative to our own heading, which makes the radar heading-up.
        Dim Курс_на_объект As Double = Traffic(Индекс, 13) - s1.Heading
        ' The bearing relative to own heading becomes screen offsets, with cos going up and sin
        ' going right. A target 1 km dead ahead at 1 nm range sits at top 95 − 48.6, about 46, and
        ' left 103.
        Dim В_пикселах_по_вертикали As Double = 95 - Traffic(Индекс, 12) * Math.Cos(градусы_в_радианы(Курс_на_объект)) * Мастштаб
        Dim В_пикселах_по_горизонтали As Double = 103 + Traffic(Индекс, 12) * Math.Sin(градусы_в_радианы(Курс_на_объект)) * Мастштаб
        Dim Цвет_объекта As New SolidColorBrush(Colors.White)
        Dim Цвет_курсора As New SolidColorBrush(Colors.Yellow)
        Dim Значок_объекта_на_экране As Object = New Shapes.Path
        Dim Traffic_distance_Nm As Double = Traffic(Индекс, 12) * 0.539957
        ' Difference in hundreds of feet, positive when the target is higher: 35 000 ft against
        ' our 33 000 ft gives +20.
        Dim Перепад_высоты As Integer = (Traffic(Индекс, 7) - s2.Altitude) / 100
        Dim ZIndex As Integer = 1
        Dim SizeofTraffic As Integer = 8
        ' Ground speeds of 2 kt or less count as stopped.
        If Traffic(Индекс, 8) <= 2 Then Traffic(Индекс, 8) = 0
        Try
            ' The rounded ground speed picks the class: 0 is parked, 2 to 50 is taxiing, and
            ' anything faster is graded by distance and height.
            Select Case Math.Round(CDbl(Traffic(Индекс, 8)))
                Case 0
                    ' Parked aircraft below 2000 ft are drawn in dim blue behind other symbols at
                    ' z −2; higher parked ones stay white.
                    If Traffic(Индекс, 7) < 2000 Then
                        Цвет_объекта = New SolidColorBrush(Color.FromRgb(46, 73, 118))
                        Цвет_курсора = New SolidColorBrush(Color.FromRgb(46, 73, 118))
                    Else
                        Цвет_объекта = New SolidColorBrush(Colors.White)
                        Цвет_курсора = New SolidColorBrush(Colors.Yellow)
                    End If
                    Значок_объекта_на_экране = New Shapes.Path
                    Значок_объекта_на_экране.Data = MainWindowInstance.FindResource("Romb_Geometry")
                    ZIndex = -2
                ' Taxiing targets are white outlines with no fill.
                Case 2 To 50
                    Цвет_объекта = New SolidColorBrush(Colors.White)
                    Значок_объекта_на_экране = New Shapes.Path
                    Значок_объекта_на_экране.Data = MainWindowInstance.FindResource("Romb_Geometry")
                Case Else
                    ' Fast targets by rounded distance in nm. Within 5 nm while we are airborne: a
                    ' red square that sets the blink flag within 700 ft (|difference| 0 to 7), a
                    ' yellow circle at 800 to 1200 ft, a filled white diamond up to 10 000 ft, an
                    ' outline beyond. A target 3 nm away and 500 ft above is red.
                    Select Case Math.Round(Traffic_distance_Nm)
                        Case 0 To 5
                            ' While we are on the ground nothing turns red or yellow; the diamond
                            ' is filled only if the target is airborne.
                            If s1.Sim_on_ground = 0 Then
                                Select Case Math.Abs(Перепад_высоты)
                                    Case 0 To 7
                                        Цвет_объекта = New SolidColorBrush(Colors.Red)
                                        Цвет_курсора = New SolidColorBrush(Colors.Red)
                                        Значок_объекта_на_экране = New Rectangle
                                        Значок_объекта_на_экране.Fill = Цвет_объекта
                                        ZIndex = 3
                                        TCAS_мигание_красным = True
                                    Case 8 To 12
                                        Цвет_объекта = New SolidColorBrush(Colors.Yellow)
                                        Значок_объекта_на_экране = New Ellipse
                                        Значок_объекта_на_экране.Fill = Цвет_объекта
                                        ZIndex = 2
                                    Case 13 To 100
                                        Цвет_объекта = New SolidColorBrush(Colors.White)
                                        Значок_объекта_на_экране = New Shapes.Path
                                        Значок_объекта_на_экране.Data = MainWindowInstance.FindResource("Romb_Geometry")
                                        Значок_объекта_на_экране.Fill = Цвет_объекта
                                        ZIndex = 1
                                    Case Else
                                        Цвет_объекта = New SolidColorBrush(Colors.White)
                                        Значок_объекта_на_экране = New Shapes.Path
                                        Значок_объекта_на_экране.Data = MainWindowInstance.FindResource("Romb_Geometry")
                                        ZIndex = 1
                                End Select
                            Else
                                Цвет_объекта = New SolidColorBrush(Colors.White)
                                Значок_объекта_на_экране = New Shapes.Path
                                Значок_объекта_на_экране.Data = MainWindowInstance.FindResource("Romb_Geometry")
                                If Traffic(Индекс, 11) = 0 Then Значок_объекта_на_экране.Fill = Цвет_объекта
                                ZIndex = 1
                            End If
                        ' From 6 to 10 nm, targets within 1200 ft are yellow and the rest white.
                        Case 6 To 10
                            Select Case Math.Abs(Перепад_высоты)
                                Case 0 To 12
                                    Цвет_объекта = New SolidColorBrush(Colors.Yellow)
                                    Значок_объекта_на_экране = New Ellipse
                                    Значок_объекта_на_экране.Fill = Цвет_объекта
                                    ZIndex = 2
                                Case 13 To 100
                                    Цвет_объекта = New SolidColorBrush(Colors.White)
                                    Значок_объекта_на_экране = New Shapes.Path
                                    Значок_объекта_на_экране.Data = MainWindowInstance.FindResource("Romb_Geometry")
                                    Значок_объекта_на_экране.Fill = Цвет_объекта
                                    ZIndex = 1
                                Case Else
                                    Цвет_объекта = New SolidColorBrush(Colors.White)
                                    Значок_объекта_на_экране = New Shapes.Path
                                    Значок_объекта_на_экране.Data = MainWindowInstance.FindResource("Romb_Geometry")
                                    ZIndex = 1
                            End Select
                        ' From 11 to 15 nm all targets are white, filled when within 10 000 ft.
                        Case 11 To 15
                            Select Case Math.Abs(Перепад_высоты)
                                Case 0 To 100
                                    Цвет_объекта = New SolidColorBrush(Colors.White)
                                    Значок_объекта_на_экране = New Shapes.Path
                                    Значок_объекта_на_экране.Data = MainWindowInstance.FindResource("Romb_Geometry")
                                    Значок_объекта_на_экране.Fill = Цвет_объекта
                                    ZIndex = 1
                                Case Else
                                    Цвет_объекта = New SolidColorBrush(Colors.White)
                                    Значок_объекта_на_экране = New Shapes.Path
                                    Значок_объекта_на_экране.Data = MainWindowInstance.FindResource("Romb_Geometry")
                                    ZIndex = 1
                            End Select
                        ' Beyond 15 nm, white outline only.
                        Case Is > 15
                            Цвет_объекта = New SolidColorBrush(Colors.White)
                            Значок_объекта_на_экране = New Shapes.Path
                            Значок_объекта_на_экране.Data = MainWindowInstance.FindResource("Romb_Geometry")
                            ZIndex = 1
                    End Select
            End Select
            Значок_объекта_на_экране.Width = SizeofTraffic
            Значок_объекта_на_экране.Height = SizeofTraffic
            Значок_объекта_на_экране.Stretch = Stretch.Fill
            Значок_объекта_на_экране.SnapsToDevicePixels = False
            Значок_объекта_на_экране.Stroke = Цвет_объекта
            ' The symbol's top-left corner goes at the computed point, so the 8 px symbol extends
            ' right and down from it.
            Canvas.SetLeft(Значок_объекта_на_экране, В_пикселах_по_горизонтали)
            Canvas.SetTop(Значок_объекта_на_экране, В_пикселах_по_вертикали)
            Panel.SetZIndex(Значок_объекта_на_экране, ZIndex)
            MainWindowInstance.TCAS_monitor.Children.Add(Значок_объекта_на_экране)

            ' A transparent 8 px button over the symbol takes the click; its name Traffic_<row>
            ' carries the row index to the main window's handler.
            Dim Невидимая_кнопка_на_объекте_трафика As New System.Windows.Controls.Button
            Невидимая_кнопка_на_объекте_трафика.Width = 8
            Невидимая_кнопка_на_объекте_трафика.Height = 8
            Невидимая_кнопка_на_объекте_трафика.Opacity = 0
            Невидимая_кнопка_на_объекте_трафика.Name = "Traffic_" & Индекс
            Невидимая_кнопка_на_объекте_трафика.Cursor = Cursors.Hand
            Canvas.SetLeft(Невидимая_кнопка_на_объекте_трафика, В_пикселах_по_горизонтали)
            Canvas.SetTop(Невидимая_кнопка_на_объекте_трафика, В_пикселах_по_вертикали)
            AddHandler Невидимая_кнопка_на_объекте_трафика.Click, AddressOf MainWindowInstance.Обработчик_клик_на_объект_Трафика
            Panel.SetZIndex(Невидимая_кнопка_на_объекте_трафика, ZIndex)
            MainWindowInstance.TCAS_monitor.Children.Add(Невидимая_кнопка_на_объекте_трафика)

            ' The selected row gets a '>' just left of its symbol.
            If Выбранный_объект_трафика = Индекс Then
                Dim Курсор As New TextBlock
                Курсор.FontSize = 9
                Курсор.Foreground = New SolidColorBrush(Color.FromRgb(94, 118, 158))
                Курсор.Text = ">"
                Canvas.SetLeft(Курсор, В_пикселах_по_горизонтали - 5)
                Canvas.SetTop(Курсор, В_пикселах_по_вертикали - 2)
                Panel.SetZIndex(Курсор, ZIndex)
                MainWindowInstance.TCAS_monitor.Children.Add(Курсор)
            End If

            ' Heading stub: a 3 px line just right of the symbol, rotated about the symbol's
            ' centre at (x + 4, y + 4).
            Dim Line_Heading As New Line
            Line_Heading.Stroke = Цвет_курсора
            Line_Heading.StrokeThickness = 1
            Line_Heading.X1 = В_пикселах_по_горизонтали + 8
            Line_Heading.Y1 = В_пикселах_по_вертикали + 4
            Line_Heading.X2 = В_пикселах_по_горизонтали + 11
            Line_Heading.Y2 = В_пикселах_по_вертикали + 4
            ' Target heading minus ours minus 90, because the unrotated stub points right. A
            ' target on our heading gives −90 and the stub points up; one at +90 relative gives 0
            ' and points right.
            Dim Курс_на_объект_трафика As Integer = Traffic(Индекс, 9) - s1.Heading - 90
            Line_Heading.RenderTransform = New RotateTransform(Курс_на_объект_трафика, В_пикселах_по_горизонтали + 4, В_пикселах_по_вертикали + 4)
            Panel.SetZIndex(Line_Heading, ZIndex)
            MainWindowInstance.TCAS_monitor.Children.Add(Line_Heading)

            ' Labels shift up to 3 px right while the stub points rightward (cosine at least 0).
            ' The altitude text moves up to 3 px away from a stub pointing up or down, each nudge
            ' clamped to its own side. At rotation 0, labels shift 3 px right and nothing moves
            ' vertically.
            Dim Перемещение_влево_подписей_при_изменении_угла_курса As Double = Math.Cos(градусы_в_радианы(Курс_на_объект_трафика)) * 3
            If Math.Cos(градусы_в_радианы(Курс_на_объект_трафика)) < 0 Then Перемещение_влево_подписей_при_изменении_угла_курса = 0
            Dim Перемещение_вверх_правой_подписи_при_изменении_угла_курса As Double = Math.Sin(градусы_в_радианы(Курс_на_объект_трафика)) * 3
            If Math.Sin(градусы_в_радианы(Курс_на_объект_трафика)) > 0 Then Перемещение_вверх_правой_подписи_при_изменении_угла_курса = 0
            Dim Перемещение_вниз_нижней_подписи_при_изменении_угла_курса As Double = Math.Sin(градусы_в_радианы(Курс_на_объект_трафика)) * 3
            If Math.Sin(градусы_в_радианы(Курс_на_объект_трафика)) < 0 Then Перемещение_вниз_нижней_подписи_при_изменении_угла_курса = 0

            ' Labels start 14 px right of the symbol when the vertical-speed arrow is drawn and 10
            ' px otherwise.
            Dim Смещение_по_горизонтали As Integer = В_пикселах_по_горизонтали + 14
            Dim Смещение_по_вертикали As Integer = В_пикселах_по_вертикали
            ' The arrow is drawn for airborne targets with nonzero vertical speed; it points up by
            ' default and is flipped downward for descent.
            If Traffic(Индекс, 11) = False And Traffic(Индекс, 10) <> 0 Then
                Dim Вертикальная_скорость As New Shapes.Path
                Вертикальная_скорость.Data = MainWindowInstance.FindResource("TopArrow_Geometry")
                Вертикальная_скорость.Fill = Цвет_объекта
                Вертикальная_скорость.Width = 4
                Вертикальная_скорость.Height = 8
                Вертикальная_скорость.Stretch = Stretch.Fill
                Вертикальная_скорость.SnapsToDevicePixels = False
                If Traffic(Индекс, 10) < 0 Then
                    Dim Группа_анимации As TransformGroup
                    Группа_анимации = New TransformGroup
                    Группа_анимации.Children.Add(New TranslateTransform(0, -9))
                    Группа_анимации.Children.Add(New ScaleTransform(1, -1))
                    Вертикальная_скорость.RenderTransform = Группа_анимации
                End If
                Canvas.SetLeft(Вертикальная_скорость, В_пикселах_по_горизонтали + 9 + Перемещение_влево_подписей_при_изменении_угла_курса)
                Canvas.SetTop(Вертикальная_скорость, В_пикселах_по_вертикали)
                Panel.SetZIndex(Вертикальная_скорость, ZIndex)
                MainWindowInstance.TCAS_monitor.Children.Add(Вертикальная_скорость)
                Смещение_по_горизонтали = В_пикселах_по_горизонтали + 14
            Else
                Смещение_по_горизонтали = В_пикселах_по_горизонтали + 10
            End If
            ' Altitude difference is shown for airborne or vertically moving targets: positive as
            ' +N above the symbol, negative below it, and 0 with no text.
            If Traffic(Индекс, 11) = 0 Or Traffic(Индекс, 10) <> 0 Then
                Dim Перепад_высоты_объекта As New TextBlock
                Перепад_высоты_объекта.FontSize = 7
                Перепад_высоты_объекта.Foreground = Цвет_объекта
                Перепад_высоты_объекта.TextAlignment = TextAlignment.Center
                Перепад_высоты_объекта.Width = 15
                Select Case Перепад_высоты
                    Case 0
                    Case Is > 0
                        Перепад_высоты_объекта.Text = "+" & Перепад_высоты
                        Canvas.SetTop(Перепад_высоты_объекта, В_пикселах_по_вертикали - 9 + Перемещение_вверх_правой_подписи_при_изменении_угла_курса)
                    Case Is < 0
                        Перепад_высоты_объекта.Text = Перепад_высоты
                        Canvas.SetTop(Перепад_высоты_объекта, В_пикселах_по_вертикали + 8 + Перемещение_вниз_нижней_подписи_при_изменении_угла_курса)
                End Select
                Canvas.SetLeft(Перепад_высоты_объекта, В_пикселах_по_горизонтали - 6)
                Panel.SetZIndex(Перепад_высоты_объекта, ZIndex)
                MainWindowInstance.TCAS_monitor.Children.Add(Перепад_высоты_объекта)
            End If

            Dim Текст_подписи As New TextBlock
            Текст_подписи.FontSize = 7
            Текст_подписи.Foreground = Цвет_объекта
            Dim Текст_подписи_как_строка As String = ""
            ' Label content by display mode. Speed is left out when it is 0, and mode 4 puts the
            ' ATC ID above the route.
            Select Case Выбранный_режим_отображения_информации
                Case 1
                    Текст_подписи.Text = ""
                Case 2
                    If Not Traffic(Индекс, 8) = 0 Then Текст_подписи.Text = CInt(Traffic(Индекс, 8)) & " kt"
                Case 3
                    If Traffic(Индекс, 0) <> "" Then
                        Текст_подписи_как_строка = Traffic(Индекс, 0) & vbCrLf
                    End If
                    If Not Traffic(Индекс, 8) = 0 Then Текст_подписи_как_строка &= CInt(Traffic(Индекс, 8)) & " kt"
                    Текст_подписи.Text = Текст_подписи_как_строка
                Case 4
                    If Traffic(Индекс, 4) <> "" Then
                        Текст_подписи_как_строка &= Traffic(Индекс, 4) & vbCrLf
                    End If
                    Текст_подписи_как_строка &= (Traffic(Индекс, 6))
                    Текст_подписи.Text = Текст_подписи_как_строка
            End Select
            Canvas.SetLeft(Текст_подписи, Смещение_по_горизонтали + Перемещение_влево_подписей_при_изменении_угла_курса)
            Canvas.SetTop(Текст_подписи, Смещение_по_вертикали)
            Panel.SetZIndex(Текст_подписи, ZIndex)
            MainWindowInstance.TCAS_monitor.Children.Add(Текст_подписи)
        Catch ex As Exception
        End Try
    End Sub
    ''' <summary>
    ''' Drives the flight timer's hands from sim absolute time and is called on each aircraft reply.
    ''' While Timer_On is True, elapsed time is the banked time plus the time since this run began;
    ''' when False, it banks the elapsed time and clears the start. At 1 h 15 min 30 s, the hour
    ''' hand is at 37.5°, the minute hand at 93° and the second hand at 180°.
    ''' </summary>
    Public Sub Время_полета()
        If Timer_On Then
            If Начало_отсчета_таймера = 0 Then
                Начало_отсчета_таймера = s1.Absolutetime
            End If
            Прошедшее_время_полета = Прошедшее_время_полета_до_остановки + s1.Absolutetime - Начало_отсчета_таймера
            Dim Часы As Integer = Int(Прошедшее_время_полета / 3600)
            Dim Минуты As Double = Math.Floor((Прошедшее_время_полета / 3600 - Часы) * 60)
            ' Hours above 23 show as 0 on the dial.
            If Часы > 23 Then Часы = 0
            Dim Секунды As Double = Прошедшее_время_полета - (Часы * 3600) - (Минуты * 60)
            MainWindowInstance.Часовая_стрелка.RenderTransform = New RotateTransform(Часы * 30 + Минуты * 0.5)
            MainWindowInstance.Минутная_стрелка.RenderTransform = New RotateTransform(Минуты * 6 + Секунды * 0.1)
            Угол_минутной_стрелки_для_время_TOD = Минуты * 6 + Секунды * 0.1
            MainWindowInstance.Секундная_стрелка.RenderTransform = New RotateTransform(Секунды * 6)
        Else
            Прошедшее_время_полета_до_остановки = Прошедшее_время_полета
            Начало_отсчета_таймера = 0
        End If

    End Sub
    ''' <summary>
    ''' Turns seconds into HH:MM and drops the seconds: 5400 gives 01:30 and 3599 gives 00:59. Hours
    ''' above 23 become 00.
    ''' </summary>
    Private Function Форматированное_время(ByVal Время_в_секундах As Double) As String
        Dim Часы As Integer = Int(Время_в_секундах / 3600)
        Dim Минуты As Double = Math.Floor((Время_в_секундах / 3600 - Часы) * 60)
        If Часы > 23 Then Часы = 0
        Return Format(Часы, "00") & ":" & Format(Минуты, "00")

    End Function
    ''' <summary>
    ''' Handles the Sim running-state event and the hotkey release.
    ''' </summary>
    Private Sub fsx_simconnect_OnRecvEvent(sender As Microsoft.FlightSimulator.SimConnect.SimConnect, data As SIMCONNECT_RECV_EVENT)

        Select Case data.uEventID
            Case SimConnect.Event_id.EVENT_Sim
                Select Case data.dwData
                    ' Sim stopped: the tick counter jumps to the limit, the animation timer stops
                    ' and the track line's start resets to (7, 0).
                    Case 0
                        Тик_SimStart = Пауза_на_время_загрузки_сима
                        Timer_Plane_icon_anim.Enabled = False
                        X1_TrackLine = 7
                        Y1_TrackLine = 0
                    ' Sim running: the counter restarts at 0 and the timer runs, so plan, airport
                    ' and traffic work waits out the load pause again.
                    Case 1
                        Timer_Plane_icon_anim.Enabled = True
                        Тик_SimStart = 0 'Необходимо внести задержку на время загрузки сима
                End Select
            ' Key release toggles the main window between Normal and Minimized; a maximized window
            ' is left as it is.
            Case SimConnect.Event_id.EVENT_PRESS_HOTKEYS
                If MainWindowInstance.WindowState = System.Windows.WindowState.Normal Then
                    MainWindowInstance.WindowState = System.Windows.WindowState.Minimized
                ElseIf MainWindowInstance.WindowState = System.Windows.WindowState.Minimized Then
                    MainWindowInstance.WindowState = System.Windows.WindowState.Normal
                End If

        End Select
    End Sub

    ''' <summary>
    ''' Turns a SimConnect exception code into text of the form 'code (name)'. Codes not listed, 31
    ''' among them, fall to the last branch.
    ''' </summary>
    Public Function SIMCONNECT_EXCEPTION(ByVal Значение As Integer) As String
        Select Case Значение
            Case 0
                Return "0 (NONE)"
            Case 1
                Return "1 (ERROR)"
            Case 2
                Return "2 (SIZE_MISMATCH)"
            Case 3
                Return "3 (UNRECOGNIZED_ID)"
            Case 4
                Return "4 (UNOPENE)"
            Case 5
                Return "5 (VERSION_MISMATCH)"
            Case 6
                Return "6 TOO_MANY_GROUPS)"
            Case 7
                Return "7 (NAME_UNRECOGNIZED)"
            Case 8
                Return "8 (TOO_MANY_EVENT_NAMES)"
            Case 9
                Return "9 (EVENT_ID_DUPLICATE)"
            Case 10
                Return "10 (TOO_MANY_MAPS)"
            Case 11
                Return "11 (TOO_MANY_OBJECTS)"
            Case 12
                Return "12 (TOO_MANY_REQUESTS)"
            Case 13
                Return "13 (WEATHER_INVALID_PORT)"
            Case 14
                Return "14 (WEATHER_INVALID_META)"
            Case 15
                Return "15 (WEATHER_UNABLE_TO_GET_OBSERVATION)"
            Case 16
                Return "16 (WEATHER_UNABLE_TO_CREATE_STATION)"
            Case 17
                Return "17 (WEATHER_UNABLE_TO_REMOVE_STATION)"
            Case 18
                Return "18 (INVALID_DATA_TYPE)"
            Case 19
                Return "19 (INVALID_DATA_SIZE)"
            Case 20
                Return "20 (DATA_ERROR)"
            Case 21
                Return "21 (INVALID_ARRAY)"
            Case 22
                Return "22 (CREATE_OBJECT_FAILED)"
            Case 23
                Return "23 (LOAD_FLIGHTPLAN_FAILED)"
            Case 24
                Return "24 (OPERATION_INVALID_FOR_OJBECT_TYPE)"
            Case 25
                Return "25 (ILLEGAL_OPERATION)"
            Case 26
                Return "26 (ALREADY_SUBSCRIBED)"
            Case 27
                Return "27 (INVALID_ENUM)"
            Case 28
                Return "28 (DEFINITION_ERROR)"
            Case 29
                Return "29 (DUPLICATE_ID)"
            Case 30
                Return "30 (DATUM_ID)"
            Case 32
                Return "32 (ALREADY_CREATED)"
            Case 33
                Return "33 (OBJECT_OUTSIDE_REALITY_BUBBLE)"
            Case 34
                Return "34 (OBJECT_CONTAINER)"
            Case 35
                Return "35 (OBJECT_AI)"
            Case 36
                Return "36 (OBJECT_ATC)"
            Case 37
                Return "37 (OBJECT_SCHEDULE)"
            Case Else
                Return CStr(Значение) & " (Неизвестное значение)"
        End Select
    End Function
    ''' <summary>
    ''' Connects or disconnects, once per arming. Without a connection it opens one bound to this
    ''' form's window and message number and builds the definitions; if the constructor throws, the
    ''' field stays Nothing. With a connection it closes it instead. The watchdog re-arms this timer
    ''' after a silent interval, so a dead link is closed on one cycle and reopened on the next.
    ''' </summary>
    Private Sub Timer_load_Tick(sender As Object, e As EventArgs) Handles Timer_load.Tick
        If fsx_simconnect Is Nothing Then
            Try
                fsx_simconnect = New Microsoft.FlightSimulator.SimConnect.SimConnect(" VB Managed Data Request", Me.Handle, WM_USER_SIMCONNECT, Nothing, 0)
                InitDataRequest()
            Catch ex As Exception
                Timer_load.Enabled = False
            End Try
        Else
            closeConnection()
        End If
        ' Disabled whatever happened, so each arming gives exactly one tick.
        Timer_load.Enabled = False
    End Sub

    ''' <summary>
    ''' Exceptions reported by the sim arrive here and are ignored.
    ''' </summary>
    Private Sub fsx_simconnect_OnRecvException(sender As Microsoft.FlightSimulator.SimConnect.SimConnect, data As SIMCONNECT_RECV_EXCEPTION)

    End Sub

    ''' <summary>
    ''' Closing the form releases the connection.
    ''' </summary>
    Private Sub SimConnect_FormClosed(sender As Object, e As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed
        closeConnection()
    End Sub

    ''' <summary>
    ''' When the sim quits, the connection is disposed and this form closes.
    ''' </summary>
    Private Sub fsx_simconnect_OnRecvQuit(sender As Microsoft.FlightSimulator.SimConnect.SimConnect, data As SIMCONNECT_RECV)
        closeConnection()
        Close()
    End Sub

    'Дисконект от сима
    Private Sub closeConnection()
        ' Setting the field to Nothing is what the null checks elsewhere and the reconnect branch
        ' of Timer_load_Tick rely on.
        If fsx_simconnect IsNot Nothing Then
            fsx_simconnect.Dispose()
            fsx_simconnect = Nothing
        End If
    End Sub

    ''' <summary>
    ''' The library signals pending data by posting WM_USER_SIMCONNECT to this window, and
    ''' ReceiveMessage then raises the OnRecv handlers on this thread. A failure while receiving
    ''' closes the form. Every other message goes to the base handler.
    ''' </summary>
    Protected Overrides Sub DefWndProc(ByRef m As System.Windows.Forms.Message)
        If m.Msg = WM_USER_SIMCONNECT Then
            If fsx_simconnect IsNot Nothing Then
                Try
                    fsx_simconnect.ReceiveMessage()
                Catch ex As Exception
                    Me.Close()
                End Try
            End If
        Else
            MyBase.DefWndProc(m)
        End If
    End Sub

    Private Sub SimConnect_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        ' Publishes this form for code that calls SimConnectInstance, including the airport search
        ' above.
        SimConnectInstance = Me
    End Sub

    ' добивание до заданного формата байт-кода полученным byte-кодом
    Public Function Format_byte(ByVal Значение As String) As String
        ' Left-pads a binary digit string to four characters: '1' becomes '0001' and '101' becomes
        ' '0101'. Four or more characters pass unchanged.
        Dim ВыходноеЗначение As String
        Select Case Len(Значение)
            Case 1
                ВыходноеЗначение = "000" & Значение
            Case 2
                ВыходноеЗначение = "00" & Значение
            Case 3
                ВыходноеЗначение = "0" & Значение
            Case Else
                ВыходноеЗначение = Значение
        End Select
        Return ВыходноеЗначение
    End Function
    ''' <summary>
    ''' Tunes NAV1 with a binary-coded-decimal frequency. The text is multiplied by 100, each
    ''' decimal digit except the last becomes a 4-bit group, and four zero bits close the value. For
    ''' 113.90, the digits 1, 1, 3, 9 give 0001 0001 0011 1001 plus 0000, hex 11390. The text must
    ''' parse with CDbl under the current culture.
    ''' </summary>
    Public Sub SetNAV(ByVal Частота As String)
        Dim Входная_строка As String = CStr(CDbl(Частота) * 100)
        Dim Выходная_строка As String = ""
        For i = 0 To Len(Входная_строка) - 2
            Выходная_строка = Выходная_строка & Format_byte(Convert.ToString(CShort(CStr(Входная_строка.Chars(i))), 2))
        Next

        Выходная_строка = Выходная_строка & "0000"

        ' Parsed as base 2, then narrowed to UInt32 for the event data.
        Dim byteDec As Long = Convert.ToInt64(Выходная_строка, 2)
        Try
            If fsx_simconnect IsNot Nothing Then
                ' With GROUPID_IS_PRIORITY, the group argument is read as a priority; GROUP0's
                ' value 1 equals the highest priority.
                fsx_simconnect.TransmitClientEvent(0, SimConnect.Event_id.EVENT_NAV1_RADIO_SET, CUInt(byteDec), SimConnect.Group_id.GROUP0, SIMCONNECT_EVENT_FLAG.GROUPID_IS_PRIORITY)
            End If
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Tunes ADF1 when the type is NDB1 and ADF2 otherwise, again as binary-coded decimal: each
    ''' character becomes 4 bits and 16 zero bits follow. Input 0350 gives 0000 0011 0101 0000 plus
    ''' the zeros, hex 03500000. Each character must be a digit for CShort. More than four digits
    ''' overflow the 32 bits in CUInt, which the Try swallows, so nothing is sent.
    ''' </summary>
    Public Sub SetADF(ByVal Тип_маяка As String, ByVal Частота As String)

        Dim Входная_строка As String = Частота
        Dim Выходная_строка As String = ""
        For i = 0 To Len(Входная_строка) - 1
            Выходная_строка = Выходная_строка & Format_byte(Convert.ToString(CShort(CStr(Входная_строка.Chars(i))), 2))
        Next
        Выходная_строка = Выходная_строка & "0000000000000000"
        Dim byteDec As Long = Convert.ToInt64(Выходная_строка, 2)
        If Тип_маяка = "NDB1" Then
            Try
                If fsx_simconnect IsNot Nothing Then
                    fsx_simconnect.TransmitClientEvent(0, SimConnect.Event_id.EVENT_ADF1_COMPLETE_SET, CUInt(byteDec), SimConnect.Group_id.GROUP0, SIMCONNECT_EVENT_FLAG.GROUPID_IS_PRIORITY)
                End If
            Catch ex As Exception
            End Try
        Else
            Try
                If fsx_simconnect IsNot Nothing Then
                    fsx_simconnect.TransmitClientEvent(0, SimConnect.Event_id.EVENT_ADF2_COMPLETE_SET, CUInt(byteDec), SimConnect.Group_id.GROUP0, SIMCONNECT_EVENT_FLAG.GROUPID_IS_PRIORITY)
                End If
            Catch ex As Exception
            End Try
        End If

    End Sub
    ''' <summary>
    ''' For airplanes, all four levers get the same value and the whole s1 is written. For
    ''' helicopters, the collective moves in steps of 5 by increment or decrement events. The loop
    ''' runs once per step, so going from 60 to 40 gives 4 steps and sends 4 decrements, and equal
    ''' values send none.
    ''' </summary>
    Public Sub SetSliderThrottleValue(ByVal Value As Integer)
        If s1.Category = "Airplane" Then

            ' Airplanes: all four levers get the same percent and the whole snapshot is written
            ' back, so the other writable fields are resent with their last received values.
            s1.Throttle1 = Value
            s1.Throttle2 = s1.Throttle1
            s1.Throttle3 = s1.Throttle1
            s1.Throttle4 = s1.Throttle1
            Try
                If fsx_simconnect IsNot Nothing Then
                    fsx_simconnect.SetDataOnSimObject(Data_define_id.DEFINITION_DATAAIRCRAFT, 0, 0, s1)
                End If
            Catch ex As Exception
            End Try
        End If
        If s1.Category = "Helicopter" Then
            ' Integer conversion rounds the step count: going from 60 to 47 gives 2.6, rounded to
            ' 3 decrements. A negative result is made positive and sent as increments.
            Dim Шаг_изменения As Integer = (s1.Collective_position - Value) / 5
            If Шаг_изменения < 0 Then
                Шаг_изменения = -Шаг_изменения
                For i = 1 To Шаг_изменения
                    If fsx_simconnect IsNot Nothing Then fsx_simconnect.TransmitClientEvent(0, SimConnect.Event_id.EVENT_COLLECTIVE_INCR, 0, SimConnect.Group_id.GROUP0, SIMCONNECT_EVENT_FLAG.GROUPID_IS_PRIORITY)
                Next
            Else
                For i = 1 To Шаг_изменения
                    If fsx_simconnect IsNot Nothing Then fsx_simconnect.TransmitClientEvent(0, SimConnect.Event_id.EVENT_COLLECTIVE_DECR, 0, SimConnect.Group_id.GROUP0, SIMCONNECT_EVENT_FLAG.GROUPID_IS_PRIORITY)
                Next
            End If
            ' The slider snaps back to the collective last reported; the new position arrives with
            ' later replies.
            MainWindowInstance.ThrottleSlider.Value = CInt(s1.Collective_position)
        End If
    End Sub
    ''' <summary>
    ''' One trim step per call, with the sign of Value giving the direction; 0 does nothing. For
    ''' airplanes, positive lowers Trim_Position by 0.1 and negative raises it, within indicator
    ''' limits of −98 and 100, and the whole snapshot is sent. For helicopters, one rotor-trim
    ''' decrement or increment event is sent under the same limits.
    ''' </summary>
    Public Sub SetTrimValue(ByVal Value As Integer)
        If s1.Category = "Airplane" Then

            If Value > 0 And s1.Trim_Indicator > -98 Then
                s1.Trim_Position -= 0.1
            End If
            If Value < 0 And s1.Trim_Indicator <= 100 Then
                s1.Trim_Position += 0.1
            End If
            Try
                If fsx_simconnect IsNot Nothing Then
                    fsx_simconnect.SetDataOnSimObject(Data_define_id.DEFINITION_DATAAIRCRAFT, 0, 0, s1)
                End If
            Catch ex As Exception
            End Try
        End If
        If s1.Category = "Helicopter" Then
            If Value > 0 And s1.Rotor_Trim_Indicator > -98 Then
                fsx_simconnect.TransmitClientEvent(0, SimConnect.Event_id.EVENT_ROTOR_TRIM_DEC, 0, SimConnect.Group_id.GROUP0, SIMCONNECT_EVENT_FLAG.GROUPID_IS_PRIORITY)
            End If
            If Value < 0 And s1.Rotor_Trim_Indicator <= 100 Then
                fsx_simconnect.TransmitClientEvent(0, SimConnect.Event_id.EVENT_ROTOR_TRIM_INC, 0, SimConnect.Group_id.GROUP0, SIMCONNECT_EVENT_FLAG.GROUPID_IS_PRIORITY)
            End If

        End If
    End Sub

    ''' <summary>
    ''' Centres the trim. Airplanes set the trim position to 0 and send the snapshot; helicopters
    ''' send the rotor-trim set event with value 0.
    ''' </summary>
    Public Sub SetTrimNeutral()
        If s1.Category = "Airplane" Then
            s1.Trim_Position = 0
            Try
                If fsx_simconnect IsNot Nothing Then
                    fsx_simconnect.SetDataOnSimObject(Data_define_id.DEFINITION_DATAAIRCRAFT, 0, 0, s1)
                End If
            Catch ex As Exception
            End Try
        End If
        If s1.Category = "Helicopter" Then
            fsx_simconnect.TransmitClientEvent(0, SimConnect.Event_id.EVENT_ROTOR_TRIM_SET, 0, SimConnect.Group_id.GROUP0, SIMCONNECT_EVENT_FLAG.GROUPID_IS_PRIORITY)
        End If
    End Sub
    ''' <summary>
    ''' Parking brake, spoilers and gear are toggles, so the sim's current state decides the result;
    ''' the next aircraft reply updates the indicator.
    ''' </summary>
    Public Sub Стояночный_тормоз()
        If fsx_simconnect IsNot Nothing Then
            fsx_simconnect.TransmitClientEvent(0, SimConnect.Event_id.EVENT_PARKING_BRAKES, 0, SimConnect.Group_id.GROUP0, SIMCONNECT_EVENT_FLAG.GROUPID_IS_PRIORITY)
        End If

    End Sub
    ''' <summary>
    ''' Landing lights are set explicitly from the last reported state: when on it sends 0, when off
    ''' it sends 1, switching them the other way.
    ''' </summary>
    Public Sub Посадочные_фары()
        If s1.Light_Landing = 1 Then
            If fsx_simconnect IsNot Nothing Then
                fsx_simconnect.TransmitClientEvent(0, SimConnect.Event_id.EVENT_LANDING_LIGHT, 0, SimConnect.Group_id.GROUP0, SIMCONNECT_EVENT_FLAG.GROUPID_IS_PRIORITY)
            End If
        Else
            If fsx_simconnect IsNot Nothing Then
                fsx_simconnect.TransmitClientEvent(0, SimConnect.Event_id.EVENT_LANDING_LIGHT, 1, SimConnect.Group_id.GROUP0, SIMCONNECT_EVENT_FLAG.GROUPID_IS_PRIORITY)
            End If
        End If
    End Sub
    Public Sub Спойлеры()
        If fsx_simconnect IsNot Nothing Then
            fsx_simconnect.TransmitClientEvent(0, SimConnect.Event_id.EVENT_SPOILERS, 0, SimConnect.Group_id.GROUP0, SIMCONNECT_EVENT_FLAG.GROUPID_IS_PRIORITY)
        End If
    End Sub
    Public Sub Шасси()
        If fsx_simconnect IsNot Nothing Then
            fsx_simconnect.TransmitClientEvent(0, SimConnect.Event_id.EVENT_GEAR, 0, SimConnect.Group_id.GROUP0, SIMCONNECT_EVENT_FLAG.GROUPID_IS_PRIORITY)
        End If
    End Sub
    ''' <summary>
    ''' Returns the highest planned altitude over rows 1 to Waypoint_count, skipping the departure
    ''' row. Above 5000 ft it is rounded to the nearest 1000 with banker's rounding, so 34 400 and
    ''' 34 500 give 34 000 while 35 500 gives 36 000. Values of 5000 and below come back unrounded,
    ''' and a plan with no positive altitude gives 0.
    ''' </summary>
    Public Function Нахождение_эшелона_по_максимальной_высоте() As Integer
        Dim Максимальная_высота As Integer = 0
        For i = 1 To Waypoint_count
            If CDbl(Waypoints(i, 3)) > Максимальная_высота Then
                Максимальная_высота = Waypoints(i, 3)
            End If
        Next
        'Округление до 1000 ft
        If Максимальная_высота > 5000 Then
            Максимальная_высота = CInt(Math.Round(Максимальная_высота / 1000) * 1000)
        End If
        Return Максимальная_высота
    End Function
    Public Function радианы_в_градусы(ByVal радианы As Double) As Double
        Return радианы * 180 / Math.PI
    End Function
    ''' <summary>
    ''' The position counts as valid only when latitude and longitude are both more than 0.001 rad
    ''' (about 6 km) from zero. The all-zero position before an aircraft loads fails, and so does
    ''' any spot that close to the equator or the prime meridian.
    ''' </summary>
    Public Function Сим_в_игре() As Boolean
        If Math.Abs(s2.Latitude) > 0.001 And Math.Abs(s2.Longitude) > 0.001 Then
            Return True
        Else
            Return False
        End If
    End Function
    ''' <summary>
    ''' Deletes row Индекс. Rows before it are copied and the rest shifted up one into a scratch
    ''' array, then copied back, and leg column 4 is recomputed for rows 1 onward from their new
    ''' neighbours. Only columns 0 to 3 are shifted and column 5 stays as it was. Removing row 2 of
    ''' rows 0 to 4 leaves 0, 1, old 3, old 4 and a count of 3.
    ''' </summary>
    Public Sub Удаление_точки_из_плана(ByVal Индекс As Integer)
        'Удаляем точку из маршрута
        Dim Маршрут_с_удаленной_точкой(100, 5) As String
        For i = 0 To Waypoint_count
            If i < Индекс Then
                Маршрут_с_удаленной_точкой(i, 0) = Waypoints(i, 0)
                Маршрут_с_удаленной_точкой(i, 1) = Waypoints(i, 1)
                Маршрут_с_удаленной_точкой(i, 2) = Waypoints(i, 2)
                Маршрут_с_удаленной_точкой(i, 3) = Waypoints(i, 3)
            ElseIf i < Waypoint_count Then
                Маршрут_с_удаленной_точкой(i, 0) = Waypoints(i + 1, 0)
                Маршрут_с_удаленной_точкой(i, 1) = Waypoints(i + 1, 1)
                Маршрут_с_удаленной_точкой(i, 2) = Waypoints(i + 1, 2)
                Маршрут_с_удаленной_точкой(i, 3) = Waypoints(i + 1, 3)
            End If
        Next
        Waypoint_count -= 1
        For i = 0 To Waypoint_count
            Waypoints(i, 0) = Маршрут_с_удаленной_точкой(i, 0)
            Waypoints(i, 1) = Маршрут_с_удаленной_точкой(i, 1)
            Waypoints(i, 2) = Маршрут_с_удаленной_точкой(i, 2)
            Waypoints(i, 3) = Маршрут_с_удаленной_точкой(i, 3)
            If i > 0 Then
                Waypoints(i, 4) = Дистанция(Waypoints(i - 1, 1), Waypoints(i - 1, 2), Waypoints(i, 1), Waypoints(i, 2))
            End If
        Next
    End Sub
    ''' <summary>
    ''' Inserts a row named Имя at Индекс and shifts that row and all after it down one, growing the
    ''' count by one. The new row copies the coordinates and altitude of the row it displaces and
    ''' gets no leg length. Callers must set its position and recompute the legs on both sides, as
    ''' both profile corrections do. The 101-row array limits Waypoint_count to 99 before an insert.
    ''' </summary>
    Public Sub Вставка_точки_в_план(ByVal Индекс As Integer, ByVal Имя As String)
        'Вставляем точку в маршрут перед индексом "Индекс"
        Dim Маршрут_со_вставленной_точкой(100, 5) As String
        For i = 0 To Waypoint_count + 1
            If i < Индекс Then
                Маршрут_со_вставленной_точкой(i, 0) = Waypoints(i, 0)
                Маршрут_со_вставленной_точкой(i, 1) = Waypoints(i, 1)
                Маршрут_со_вставленной_точкой(i, 2) = Waypoints(i, 2)
                Маршрут_со_вставленной_точкой(i, 3) = Waypoints(i, 3)
                Маршрут_со_вставленной_точкой(i, 4) = Waypoints(i, 4)
            ElseIf i = Индекс Then
                Маршрут_со_вставленной_точкой(i, 0) = Имя
                Маршрут_со_вставленной_точкой(i, 1) = Waypoints(i, 1)
                Маршрут_со_вставленной_точкой(i, 2) = Waypoints(i, 2)
                Маршрут_со_вставленной_точкой(i, 3) = Waypoints(i, 3)
            Else
                Маршрут_со_вставленной_точкой(i, 0) = Waypoints(i - 1, 0)
                Маршрут_со_вставленной_точкой(i, 1) = Waypoints(i - 1, 1)
                Маршрут_со_вставленной_точкой(i, 2) = Waypoints(i - 1, 2)
                Маршрут_со_вставленной_точкой(i, 3) = Waypoints(i - 1, 3)
                Маршрут_со_вставленной_точкой(i, 4) = Waypoints(i - 1, 4)
            End If
        Next
        Waypoint_count += 1
        For i = 0 To Waypoint_count
            Waypoints(i, 0) = Маршрут_со_вставленной_точкой(i, 0)
            Waypoints(i, 1) = Маршрут_со_вставленной_точкой(i, 1)
            Waypoints(i, 2) = Маршрут_со_вставленной_точкой(i, 2)
            Waypoints(i, 3) = Маршрут_со_вставленной_точкой(i, 3)
            Waypoints(i, 4) = Маршрут_со_вставленной_точкой(i, 4)
        Next
    End Sub
    Public Sub Коррекция_профиля_подъема()
        ' Climb distance in km is feet × 0.000305 km/ft ÷ tan(2.9°). 30000 ft gives about 180 km
        ' and 7000 ft about 42 km. The cap in Читаем_план_полета keeps it at no more than about
        ' 54% of the route, which the loop needs in order to stop. cruising_altitude must be above
        ' 0 so that Индекс_найденной_точки ends at 1 or more and the row before it exists.
        Dim Дистанция_от_набора_до_начала_крейсирования As Double = cruising_altitude * 0.000305 / Math.Tan(градусы_в_радианы(Угол_снижения))
        Индекс_найденной_точки = 0
        Dim L As Double
        ' Stops at the first row whose distance from the start reaches the climb distance.
        Do While Дистанция_от_набора_до_начала_крейсирования > Дистанция_от_начала_маршрута_до_точки(Индекс_найденной_точки)
            Индекс_найденной_точки += 1
        Loop
        ' L is the distance from the start to the found row, at least the climb distance.
        L = Дистанция_от_начала_маршрута_до_точки(Индекс_найденной_точки)
        ' Course from the found row back toward the row before it, taken before the insertion
        ' moves the found row one down.
        Dim Направление_отрезка As Double = Курс_на_точку(Waypoints(Индекс_найденной_точки, 1), Waypoints(Индекс_найденной_точки, 2), Waypoints(Индекс_найденной_точки - 1, 1), Waypoints(Индекс_найденной_точки - 1, 2))

        'Вставим точку "TIMECRUIS" перед найденной точкой
        Вставка_точки_в_план(Индекс_найденной_точки, "TIMECRUIS")
        ' Briefly holds the offset back from the found row, now one down. Both adjacent legs are
        ' recalculated two lines down.
        Waypoints(Индекс_найденной_точки, 4) = L - Дистанция_от_набора_до_начала_крейсирования
        ' Latitude is computed first because the longitude formula needs the new latitude. With a
        ' climb distance of 180 km and the found row 200 km out, TIMECRUIS lands 20 km back toward
        ' the previous row, 180 km along the route.
        Waypoints(Индекс_найденной_точки, 1) = широтa2(Waypoints(Индекс_найденной_точки + 1, 1), Направление_отрезка, Waypoints(Индекс_найденной_точки, 4))
        Waypoints(Индекс_найденной_точки, 2) = долготa2(Waypoints(Индекс_найденной_точки + 1, 2), Waypoints(Индекс_найденной_точки + 1, 1), Waypoints(Индекс_найденной_точки, 1), Направление_отрезка, Waypoints(Индекс_найденной_точки, 4))
        Waypoints(Индекс_найденной_точки, 4) = Дистанция(Waypoints(Индекс_найденной_точки - 1, 1), Waypoints(Индекс_найденной_точки - 1, 2), Waypoints(Индекс_найденной_точки, 1), Waypoints(Индекс_найденной_точки, 2))
        Waypoints(Индекс_найденной_точки + 1, 4) = Дистанция(Waypoints(Индекс_найденной_точки, 1), Waypoints(Индекс_найденной_точки, 2), Waypoints(Индекс_найденной_точки + 1, 1), Waypoints(Индекс_найденной_точки + 1, 2))
        Индекс_точки_завешения_набора = Индекс_найденной_точки
    End Sub
    ''' <summary>
    ''' Mirrors the climb correction from the end, using the same distance formula since both phases
    ''' use the same angle. The search walks down from the last row to the first whose remaining
    ''' distance reaches the descent distance, and TIMEDSCNT goes after it. Then every row's
    ''' altitude is rewritten into climb, cruise and descent. The loop relies on the route being at
    ''' least as long as the descent distance.
    ''' </summary>
    Public Sub Коррекция_профиля_снижения()
        Dim Дистанция_от_снижения_до_конца_полета As Double = cruising_altitude * 0.000305 / Math.Tan(градусы_в_радианы(Угол_снижения))
        Индекс_найденной_точки = Waypoint_count
        Dim L As Double
        Do While Дистанция_от_снижения_до_конца_полета > Дистанция_от_точки_до_конца_маршрута(Индекс_найденной_точки)
            Индекс_найденной_точки -= 1
        Loop
        L = Дистанция_от_точки_до_конца_маршрута(Индекс_найденной_точки)
        ' The new point goes L − D km forward from the found row, leaving exactly the descent
        ' distance to the end.
        Dim Направление_отрезка As Double = Курс_на_точку(Waypoints(Индекс_найденной_точки, 1), Waypoints(Индекс_найденной_точки, 2), Waypoints(Индекс_найденной_точки + 1, 1), Waypoints(Индекс_найденной_точки + 1, 2))

        'Вставим точку "TIMEDSCNT" после найденной точки
        Вставка_точки_в_план(Индекс_найденной_точки + 1, "TIMEDSCNT")
        ' Offset forward from the found row. With 200 km from that row to the end and a 180 km
        ' descent distance, TIMEDSCNT sits 20 km further on, 180 km before the end.
        Waypoints(Индекс_найденной_точки + 1, 4) = L - Дистанция_от_снижения_до_конца_полета
        Waypoints(Индекс_найденной_точки + 1, 1) = широтa2(Waypoints(Индекс_найденной_точки, 1), Направление_отрезка, Waypoints(Индекс_найденной_точки + 1, 4))
        Waypoints(Индекс_найденной_точки + 1, 2) = долготa2(Waypoints(Индекс_найденной_точки, 2), Waypoints(Индекс_найденной_точки, 1), Waypoints(Индекс_найденной_точки + 1, 1), Направление_отрезка, Waypoints(Индекс_найденной_точки + 1, 4))
        ' The new row keeps L − D as its own leg; only the leg after it needs recomputing.
        Waypoints(Индекс_найденной_точки + 2, 4) = Дистанция(Waypoints(Индекс_найденной_точки + 1, 1), Waypoints(Индекс_найденной_точки + 1, 2), Waypoints(Индекс_найденной_точки + 2, 1), Waypoints(Индекс_найденной_точки + 2, 2))
        Индекс_точки_начала_снижения = Индекс_найденной_точки + 1
        ' Rows up to the top of descent get cruise altitude, except those before the top of climb.
        ' Those get tan(2.9°) × km from the start × 3280.84 ft per km, so a row 50 km out gets
        ' about 8310 ft and row 0 gets 0.
        For i = 0 To Индекс_точки_начала_снижения
            If i <= Индекс_точки_начала_снижения Then
                Waypoints(i, 3) = cruising_altitude
                If i < Индекс_точки_завешения_набора Then
                    Waypoints(i, 3) = Math.Tan(градусы_в_радианы(Угол_снижения)) * Дистанция_от_начала_маршрута_до_точки(i) * 3280.84
                End If
            End If
        Next
        ' From the top of climb on, rows up to the top of descent stay at cruise. Later rows get
        ' the same slope measured to the end, so a row 30 km before the end gets about 4990 ft and
        ' the last row 0.
        For i = Индекс_точки_завешения_набора To Waypoint_count
            If i <= Индекс_точки_начала_снижения Then
                Waypoints(i, 3) = cruising_altitude
            Else
                Waypoints(i, 3) = Math.Tan(градусы_в_радианы(Угол_снижения)) * Дистанция_от_точки_до_конца_маршрута(i) * 3280.84
            End If
        Next
    End Sub
    ''' <summary>
    ''' Removes the drawn profile and labels and resets the pen to (7, 0); the 7 px is the left
    ''' margin that every x coordinate on the profile adds.
    ''' </summary>
    Public Sub Очищаем_экран_от_предыдущего_плана()
        If MainWindowInstance.План_полета_панель.Children.Count > 0 Then
            MainWindowInstance.План_полета_панель.Children.Clear()
        End If
        If MainWindowInstance.CanvasFlightplan.Children.Count > 0 Then
            MainWindowInstance.CanvasFlightplan.Children.Clear()
        End If
        Array.Clear(Waypoint_label_arr, 0, 100)
        Array.Clear(Вертикальный_пунктир_arr, 0, 100)
        Количество_вертикальных_пунктиров = -1
        X1_линии_плана = 7
        Y1_линии_плана = 0
    End Sub
    Public Sub Очищаем_экран_trackline()
        ' Removes the flown-track line from its own canvas.
        If MainWindowInstance.CanvasTrackline.Children.Count > 0 Then
            MainWindowInstance.CanvasTrackline.Children.Clear()
        End If
    End Sub
    ''' <summary>
    ''' Draws the profile. It picks a canvas height from the row count and flips the canvas so y
    ''' grows up from the bottom. It then draws reference levels and, per row, a segment, a dashed
    ''' vertical and a label, and places the plane icon. x is distance × Множитель_по_широте + 7 and
    ''' y is altitude × Множитель_по_высоте: on a 500 km route at 35 000 ft, a row 250 km out at 17
    ''' 500 ft lands near (162, 35).
    ''' </summary>
    Public Sub Рисуем_профиль_плана_полета()
        Очищаем_экран_от_предыдущего_плана()
        ' More rows mean a shorter canvas: 140 px for a count up to 11, down to 80 px above 27.
        Select Case Waypoint_count
            Case Is <= 11
                Высота_холста = 140
            Case 12 To 16
                Высота_холста = 132
            Case 17 To 23
                Высота_холста = 117
            Case 24 To 27
                Высота_холста = 101
            Case Else
                Высота_холста = 80
        End Select
        MainWindowInstance.CanvasVT.Height = Высота_холста
        ' Scaling by −1 and then moving down by the height puts y = 0 at the bottom edge, so
        ' altitudes draw upward; text drawn here must be flipped back to read upright.
        Dim Группа_для_инверсии As TransformGroup
        Группа_для_инверсии = New TransformGroup
        Группа_для_инверсии.Children.Add(New ScaleTransform(1, -1))
        Группа_для_инверсии.Children.Add(New TranslateTransform(0, MainWindowInstance.CanvasVT.Height))
        MainWindowInstance.CanvasVT.RenderTransform = Группа_для_инверсии
        ' A dashed FL180 line is added only when cruise is above it. The cruise line is always
        ' drawn, and the ATC level only when it differs.
        If cruising_altitude > 18000 Then
            Горизонтальный_пунктир(18000)
        End If
        Горизонтальный_пунктир(cruising_altitude)
        If Not cruising_altitude = cruising_altitude_ATC Then
            Горизонтальный_пунктир_Эшелон_АТС(cruising_altitude_ATC)
        End If
        Dim Дистанция_накопительная = 0

        For i = 0 To Waypoint_count
            Линия_плана(CInt((Дистанция_накопительная + Waypoints(i, 4)) * Множитель_по_широте + 7), CInt(Val(Waypoints(i, 3)) * Множитель_по_высоте))
            Вертикальный_пунктир(CInt((Дистанция_накопительная + Waypoints(i, 4)) * Множитель_по_широте + 7), CInt(Val(Waypoints(i, 3)) * Множитель_по_высоте))
            Дистанция_накопительная += Waypoints(i, 4)
            Waypoint_label(i)
        Next
        ' A new icon object replaces the main window's Plane_icon on each redraw; tick 9 moves it
        ' with a RenderTransform.
        MainWindowInstance.Plane_icon = New Shapes.Path
        MainWindowInstance.Plane_icon.Data = MainWindowInstance.FindResource("Plane_icon_Geometry")
        MainWindowInstance.Plane_icon.Fill = New SolidColorBrush(Color.FromRgb(251, 117, 233))
        MainWindowInstance.Plane_icon.Width = 15.429
        MainWindowInstance.Plane_icon.Height = 4.086
        MainWindowInstance.Plane_icon.Stretch = Stretch.Fill
        MainWindowInstance.Plane_icon.SnapsToDevicePixels = False
        MainWindowInstance.CanvasFlightplan.Children.Add(MainWindowInstance.Plane_icon)
        ' The icon starts at the last pen position, the end of the route, until the next tick 9
        ' moves it.
        MainWindowInstance.Plane_icon.RenderTransform = New TranslateTransform(X1_линии_плана - 7, Y1_линии_плана)
        ' The main window attaches its handlers to the VP dashes now that they exist.
        MainWindowInstance.Навешивание_событий_на_вертикальные_пунктиры()
        Профиль_полета_нарисован = True

    End Sub
    ''' <summary>
    ''' Adds the hidden next-row arrow and the label 'row. name' for one row. The name
    ''' WPL&lt;counter&gt; carries the row index to the click handler, so the counter must match the
    ''' row index. Читаем_план_полета resets it to −1 before a redraw, so label k belongs to row k.
    ''' </summary>
    Public Sub Waypoint_label(ByVal Индекс As Integer)
        Waypoint_label_count += 1
        Waypoint_arrow_arr(Waypoint_label_count) = New Shapes.Path
        Waypoint_arrow_arr(Waypoint_label_count).Data = MainWindowInstance.FindResource("Arrow_Geometry")
        Waypoint_arrow_arr(Waypoint_label_count).Fill = New SolidColorBrush(Color.FromRgb(251, 117, 233))
        Waypoint_arrow_arr(Waypoint_label_count).Width = 13.025
        Waypoint_arrow_arr(Waypoint_label_count).Height = 5.767
        Waypoint_arrow_arr(Waypoint_label_count).Margin = New Thickness(1, 0, -3, 0)
        Waypoint_arrow_arr(Waypoint_label_count).Stretch = Stretch.Fill
        Waypoint_arrow_arr(Waypoint_label_count).SnapsToDevicePixels = False
        Waypoint_arrow_arr(Waypoint_label_count).Visibility = Visibility.Collapsed

        Waypoint_label_arr(Waypoint_label_count) = New Label
        Waypoint_label_arr(Waypoint_label_count).Name = "WPL" & CStr(Waypoint_label_count)
        Waypoint_label_arr(Waypoint_label_count).Foreground = New SolidColorBrush(Colors.White)
        Waypoint_label_arr(Waypoint_label_count).Borderbrush = New SolidColorBrush(Color.FromRgb(117, 119, 141))
        Waypoint_label_arr(Waypoint_label_count).BorderThickness = New Thickness(1)
        Waypoint_label_arr(Waypoint_label_count).Padding = New Thickness(5, 1, 5, 1)
        Waypoint_label_arr(Waypoint_label_count).Margin = New Thickness(5, 2, 2, 2)
        Waypoint_label_arr(Waypoint_label_count).Fontsize = 7

        Waypoint_label_arr(Waypoint_label_count).Content = Индекс & ". " & Waypoints(Индекс, 0)
        ' The departure label (row 0) adds the course from row 0 to row 1, and the destination
        ' label (a later row) adds the course of the last leg. Only these two labels respond to
        ' clicks; a round trip has the same code on both.
        If Waypoints(Индекс, 0) = departure_id And Индекс = 0 Then
            Waypoint_label_arr(Waypoint_label_count).Content += "  " & CInt(Курс_на_точку(Waypoints(0, 1), Waypoints(0, 2), Waypoints(1, 1), Waypoints(1, 2))) & "°"
            Waypoint_label_arr(Waypoint_label_count).Cursor = Cursors.Hand
            Waypoint_label_arr(Waypoint_label_count).AddHandler(Label.MouseDownEvent, New MouseButtonEventHandler(AddressOf Обработчик_информация_об_аэропорте))
        End If
        If Waypoints(Индекс, 0) = destination_id And Индекс > 0 Then
            Waypoint_label_arr(Waypoint_label_count).Content += "  " & CInt(Курс_на_точку(Waypoints(Индекс - 1, 1), Waypoints(Индекс - 1, 2), Waypoints(Индекс, 1), Waypoints(Индекс, 2))) & "°"
            Waypoint_label_arr(Waypoint_label_count).Cursor = Cursors.Hand
            Waypoint_label_arr(Waypoint_label_count).AddHandler(Label.MouseDownEvent, New MouseButtonEventHandler(AddressOf Обработчик_информация_об_аэропорте))
        End If

        MainWindowInstance.План_полета_панель.Children.Add(Waypoint_arrow_arr(Waypoint_label_count))
        MainWindowInstance.План_полета_панель.Children.Add(Waypoint_label_arr(Waypoint_label_count))
    End Sub

    ''' <summary>
    ''' Reads the row index back from the label name, so WPL3 gives 3. It then switches to the
    ''' airport-info screen and loads that row's identifier.
    ''' </summary>
    Public Sub Обработчик_информация_об_аэропорте(ByVal На_кого_нажали As Object, ByVal e As System.EventArgs)
        Dim Номер_точки_маршрута As Integer = Val(На_кого_нажали.Name.Replace("WPL", ""))
        MainWindowInstance.Сброс_выбора_экрана()
        MainWindowInstance.ЭкранAPTINFO.Visibility = Visibility.Visible
        MainWindowInstance.TextBlock_Destination.Visibility = Visibility.Visible
        MainWindowInstance.ICAOTextBox.Visibility = Visibility.Collapsed
        MainWindowInstance.lblFIND.Visibility = Visibility.Collapsed
        MainWindowInstance.Читаем_ARPT_RWY(Waypoints(Номер_точки_маршрута, 0))

    End Sub
    ''' <summary>
    ''' Draws the next segment of the profile polyline from the pen to (X2, Y2) and moves the pen
    ''' there, so calls must come in route order.
    ''' </summary>
    Public Sub Линия_плана(ByVal X2 As Integer, ByVal Y2 As Integer)

        Dim Линия_плана As New Line
        Линия_плана.Stroke = New SolidColorBrush(Color.FromRgb(117, 119, 141))
        Линия_плана.StrokeThickness = 1
        Линия_плана.X1 = X1_линии_плана
        Линия_плана.Y1 = Y1_линии_плана
        Линия_плана.X2 = X2
        Линия_плана.Y2 = Y2
        MainWindowInstance.CanvasFlightplan.Children.Add(Линия_плана)
        Panel.SetZIndex(Линия_плана, -1)
        X1_линии_плана = X2
        Y1_линии_плана = Y2
    End Sub
    ''' <summary>
    ''' Extends the flown-track line on the profile to (X2, Y2). A zero start coordinate is replaced
    ''' by the new point, so the first call draws a zero-length segment. A segment is drawn only
    ''' when the horizontal jump is at most 30 seconds of travel at the current ground speed and sim
    ''' rate, in pixels; a larger jump leaves a gap. At 300 kt, rate 1 and 0.622 px/km, the
    ''' allowance is about 2.9 px.
    ''' </summary>
    Public Sub TrackLine(ByVal X2 As Integer, ByVal Y2 As Integer)
        If X1_TrackLine = 0 Then
            X1_TrackLine = X2
        End If
        If Y1_TrackLine = 0 Then
            Y1_TrackLine = Y2
        End If
        Dim Протяженность_вектора_скорости_1sec As Double = s1.Ground_Velocity / 360 * 1.852 * Множитель_по_широте * s1.Simrate * 3
        If Math.Abs(X2 - X1_TrackLine) <= Протяженность_вектора_скорости_1sec Then

            Dim TrackLine As New Line
            TrackLine.Stroke = New SolidColorBrush(Color.FromRgb(145, 65, 134))
            TrackLine.StrokeThickness = 1
            TrackLine.X1 = X1_TrackLine
            TrackLine.Y1 = Y1_TrackLine
            TrackLine.X2 = X2
            TrackLine.Y2 = Y2
            MainWindowInstance.CanvasTrackline.Children.Add(TrackLine)
            Panel.SetZIndex(TrackLine, -1)
        End If
        X1_TrackLine = X2
        Y1_TrackLine = Y2
    End Sub

    ''' <summary>
    ''' Adds a dashed vertical from the baseline up to a row's point, named VP&lt;n&gt; and kept in
    ''' the array for the main window's handlers.
    ''' </summary>
    Public Sub Вертикальный_пунктир(ByVal X2 As Integer, ByVal Y2 As Integer)
        Количество_вертикальных_пунктиров += 1
        Вертикальный_пунктир_arr(Количество_вертикальных_пунктиров) = New Line
        Вертикальный_пунктир_arr(Количество_вертикальных_пунктиров).Name = "VP" & CStr(Количество_вертикальных_пунктиров)
        Вертикальный_пунктир_arr(Количество_вертикальных_пунктиров).Stroke = New SolidColorBrush(Color.FromRgb(117, 119, 141))
        Вертикальный_пунктир_arr(Количество_вертикальных_пунктиров).StrokeThickness = 1
        Вертикальный_пунктир_arr(Количество_вертикальных_пунктиров).StrokeDashArray = New Windows.Media.DoubleCollection({2, 3})
        Вертикальный_пунктир_arr(Количество_вертикальных_пунктиров).X1 = X2
        Вертикальный_пунктир_arr(Количество_вертикальных_пунктиров).Y1 = 0
        Вертикальный_пунктир_arr(Количество_вертикальных_пунктиров).X2 = X2
        Вертикальный_пунктир_arr(Количество_вертикальных_пунктиров).Y2 = Y2
        MainWindowInstance.CanvasFlightplan.Children.Add(Вертикальный_пунктир_arr(Количество_вертикальных_пунктиров))
        Panel.SetZIndex(Вертикальный_пунктир_arr(Количество_вертикальных_пунктиров), -1)

    End Sub
    ''' <summary>
    ''' Draws a dashed level line across the 327 px profile at altitude Y2, with an FL label on a
    ''' dark backing. The label's transform moves it to −(Y2 × scale) − 10 and flips it, undoing the
    ''' canvas flip so it reads upright just above the line. FL is Y2 ÷ 100, so 35 000 shows FL350
    ''' and 12 500 FL125.
    ''' </summary>
    Public Sub Горизонтальный_пунктир(ByVal Y2 As Integer)

        Dim Горизонтальный_пунктир As New Line
        Горизонтальный_пунктир.Stroke = New SolidColorBrush(Color.FromRgb(117, 119, 141))
        Горизонтальный_пунктир.StrokeThickness = 1
        Горизонтальный_пунктир.StrokeDashArray = New Windows.Media.DoubleCollection({2, 3})
        Горизонтальный_пунктир.X1 = 0
        Горизонтальный_пунктир.Y1 = Y2 * Множитель_по_высоте
        Горизонтальный_пунктир.X2 = 327
        Горизонтальный_пунктир.Y2 = Y2 * Множитель_по_высоте
        MainWindowInstance.CanvasFlightplan.Children.Add(Горизонтальный_пунктир)
        Panel.SetZIndex(Горизонтальный_пунктир, -1)

        Dim Шторка_под_надписью As New Rectangle
        Шторка_под_надписью.Width = 25
        Шторка_под_надписью.Height = 9
        Шторка_под_надписью.Fill = New SolidColorBrush(Color.FromRgb(16, 20, 33))

        Dim Надпись_эшелон As New TextBlock

        Dim Группа_для_инверсии As TransformGroup
        Группа_для_инверсии = New TransformGroup
        Группа_для_инверсии.Children.Add(New TranslateTransform(0, (0 - Y2) * Множитель_по_высоте - 10))
        Группа_для_инверсии.Children.Add(New ScaleTransform(1, -1))

        Надпись_эшелон.Foreground = New SolidColorBrush(Color.FromRgb(117, 119, 141))
        Надпись_эшелон.FontSize = 8
        Надпись_эшелон.Text = "FL" & Y2 / 100
        Надпись_эшелон.RenderTransform = Группа_для_инверсии

        Шторка_под_надписью.RenderTransform = Группа_для_инверсии
        MainWindowInstance.CanvasFlightplan.Children.Add(Шторка_под_надписью)
        MainWindowInstance.CanvasFlightplan.Children.Add(Надпись_эшелон)

    End Sub
    ''' <summary>
    ''' The same kind of level line, but blue, for the ATC-filed level, with its label at the right
    ''' end (x 293).
    ''' </summary>
    Public Sub Горизонтальный_пунктир_Эшелон_АТС(ByVal Y2 As Integer)

        Dim Горизонтальный_пунктир As New Line
        Горизонтальный_пунктир.Stroke = New SolidColorBrush(Color.FromRgb(120, 180, 240))
        Горизонтальный_пунктир.StrokeThickness = 1
        Горизонтальный_пунктир.StrokeDashArray = New Windows.Media.DoubleCollection({2, 3})
        Горизонтальный_пунктир.X1 = 0
        Горизонтальный_пунктир.Y1 = Y2 * Множитель_по_высоте
        Горизонтальный_пунктир.X2 = 327
        Горизонтальный_пунктир.Y2 = Y2 * Множитель_по_высоте
        MainWindowInstance.CanvasFlightplan.Children.Add(Горизонтальный_пунктир)
        Panel.SetZIndex(Горизонтальный_пунктир, -1)

        Dim Шторка_под_надписью As New Rectangle
        Шторка_под_надписью.Width = 40
        Шторка_под_надписью.Height = 2
        Шторка_под_надписью.Fill = New SolidColorBrush(Color.FromRgb(16, 20, 33))

        Dim Надпись_эшелон As New TextBlock

        Dim Группа_для_инверсии As TransformGroup
        Группа_для_инверсии = New TransformGroup
        Группа_для_инверсии.Children.Add(New TranslateTransform(293, (0 - Y2) * Множитель_по_высоте - 9))
        Группа_для_инверсии.Children.Add(New ScaleTransform(1, -1))

        Надпись_эшелон.Foreground = New SolidColorBrush(Color.FromRgb(120, 180, 240))
        Надпись_эшелон.FontSize = 7
        Надпись_эшелон.Text = "ATC FL" & Y2 / 100
        Надпись_эшелон.RenderTransform = Группа_для_инверсии

        Шторка_под_надписью.RenderTransform = Группа_для_инверсии
        MainWindowInstance.CanvasFlightplan.Children.Add(Шторка_под_надписью)
        MainWindowInstance.CanvasFlightplan.Children.Add(Надпись_эшелон)

    End Sub
    ''' <summary>
    ''' Great-circle distance by the haversine formula on a 6371 km sphere. Inputs are radians and
    ''' the result is km; callers multiply by 0.539957 for nautical miles. Points 0.01 rad of
    ''' latitude apart are 63.71 km apart.
    ''' </summary>
    Public Function Дистанция(ByVal широта1 As Double, ByVal долгота1 As Double, ByVal широта2 As Double, ByVal долгота2 As Double) As Double

        Dim EarthRadius As Double = 6371000
        Dim dLat As Double = (широта2 - широта1)
        Dim dLon As Double = (долгота2 - долгота1)
        Dim a1 As Double = ((Math.Sin(dLat / 2) * Math.Sin(dLat / 2)) + (Math.Cos(широта1) * Math.Cos(широта2)) *
        Math.Sin(dLon / 2) * Math.Sin(dLon / 2))
        Dim c As Double = (2 * Math.Atan2(Math.Sqrt(a1), Math.Sqrt(1 - a1)))
        Dim Distance As Double = EarthRadius * c
        Return Distance / 1000
    End Function

    ''' <summary>
    ''' Sums column 4 for rows Индекс + 1 to Waypoint_count, the distance still to go after that
    ''' row; the last row gives 0. With legs of 10, 20 and 30 km on rows 1 to 3, row 1 gives 50.
    ''' </summary>
    Public Function Дистанция_от_точки_до_конца_маршрута(ByVal Индекс As Integer) As Double
        Dim Дистанция As Double
        For i = Индекс To Waypoint_count
            If i + 1 <= Waypoint_count Then
                Дистанция += Waypoints(i + 1, 4)
            End If
        Next
        Return Дистанция
    End Function

    ''' <summary>
    ''' Sums the legs of rows 1 through Индекс, the distance from the departure to that row; row 0
    ''' gives 0. A conversion error stops the sum and returns the partial total.
    ''' </summary>
    Public Function Дистанция_от_начала_маршрута_до_точки(ByVal Индекс As Integer) As Double
        Dim Дистанция As Double
        Try
            For i = 1 To Индекс
                Дистанция += Waypoints(i, 4)
            Next
        Catch
        End Try
        Return Дистанция
    End Function

    ''' <summary>
    ''' Initial great-circle bearing in degrees, from 0 up to 360, from inputs in radians. Due east
    ''' along the equator gives 90 and due west 270.
    ''' </summary>
    Public Function Курс_на_точку(ByVal широта1 As Double, ByVal долгота1 As Double, ByVal широта2 As Double, ByVal долгота2 As Double) As Double
        Dim y As Double = Math.Sin(долгота2 - долгота1) * Math.Cos(широта2)
        Dim x As Double = Math.Cos(широта1) * Math.Sin(широта2) - Math.Sin(широта1) * Math.Cos(широта2) * Math.Cos(долгота2 - долгота1)

        Dim brng As Double = Math.Atan2(y, x)
        brng = brng * 180 / Math.PI

        If brng < 0 Then
            brng = brng + 360
        End If

        Return brng
    End Function

    ''' <summary>
    ''' Latitude reached after Дистанция_км along initial bearing Курс (degrees) from широта1
    ''' (radians) on the same 6371 km sphere; the result is in radians.
    ''' </summary>
    Public Function широтa2(ByVal широта1 As Double, ByVal Курс As Double, ByVal Дистанция_км As Double) As Double
        Dim R = 6371000 ' Earth radius
        Dim d = Дистанция_км * 1000 ' метры
        Курс = градусы_в_радианы(Курс)
        Return Math.Asin(Math.Sin(широта1) * Math.Cos(d / R) + Math.Cos(широта1) * Math.Sin(d / R) * Math.Cos(Курс))
    End Function
    ''' <summary>
    ''' Matching longitude. It needs the destination latitude from широтa2, so that must be computed
    ''' first; the result is not normalised to ±π.
    ''' </summary>
    Public Function долготa2(ByVal долгота1 As Double, ByVal широта1 As Double, ByVal широта2 As Double, ByVal Курс As Double, ByVal Дистанция_км As Double) As Double
        Dim R = 6371000 ' Earth radius
        Dim d = Дистанция_км * 1000 ' метры
        Курс = градусы_в_радианы(Курс)
        Return долгота1 + Math.Atan2(Math.Sin(Курс) * Math.Sin(d / R) * Math.Cos(широта1), Math.Cos(d / R) - Math.Sin(широта1) * Math.Sin(широта2))
    End Function

    Public Function градусы_в_радианы(ByVal градусы As Double) As Double
        Return градусы * Math.PI / 180
    End Function

    'Приводим строку в формате градус+минута+секунда в десятично-дробное значение
    Public Function град_мин_в_дес_дробь(ByVal Входное_значение_str As String) As Double

        ' Parses text such as N55° 30.00' into signed decimal degrees. It splits at the degree
        ' sign, treats a leading W or S as negative, drops the first character and adds minutes ÷
        ' 60. That example gives 55.5, and W37° 30.00' gives −37.5. The text must contain a degree
        ' sign and begin with the hemisphere letter.
        Dim СимволРазделенияГрадусовМинут As String = "°"
        Dim Массив_Градусы_минуты As String() ' вспомогательный массив для разбивки строк
        Массив_Градусы_минуты = Входное_значение_str.Split(СимволРазделенияГрадусовМинут)
        Dim Отрицательное_значение As Boolean
        Dim Градусы As String = Массив_Градусы_минуты(0).Trim
        Dim Минуты As String = Массив_Градусы_минуты(1)
        Dim Выходное_значение As Double
        If Градусы.StartsWith("W") Or Градусы.StartsWith("S") Then
            Отрицательное_значение = True
        End If
        Градусы = Градусы.Remove(0, 1)
        Минуты = Val(Минуты.Replace("'", ""))
        Выходное_значение = Градусы + (Минуты / 60)
        If Отрицательное_значение Then Выходное_значение = -Выходное_значение
        Return Выходное_значение

    End Function
    Public Function Десятичный_разделитель() As String
        Return Mid(CStr(0.5), 1, 1)
    End Function
    ''' <summary>
    ''' Removes one TIMECRUIS row, then one TIMEDSCNT row, taking the last match of each name,
    ''' before the profile corrections insert new ones. The second search runs after the first
    ''' removal, so its index refers to the shifted rows.
    ''' </summary>
    Public Sub Удаление_индексов_точек_набора_и_снижения()
        Dim Название_удаляемой_точки As Boolean
        Dim Индекс As Integer
        For i = 0 To Waypoint_count
            If Waypoints(i, 0) = "TIMECRUIS" Then
                Индекс = i
                Название_удаляемой_точки = True
            End If
        Next
        If Название_удаляемой_точки Then
            Удаление_точки_из_плана(Индекс)
        End If
        Название_удаляемой_точки = False
        For i = 0 To Waypoint_count
            If Waypoints(i, 0) = "TIMEDSCNT" Then
                Индекс = i
                Название_удаляемой_точки = True
            End If
        Next
        If Название_удаляемой_точки Then
            Удаление_точки_из_плана(Индекс)
        End If
    End Sub
    ''' <summary>
    ''' Records the rows named TIMECRUIS and TIMEDSCNT; if a name appears twice, the later row wins.
    ''' </summary>
    Public Sub Нахождение_индексов_точек_набора_и_снижения()
        For i = 0 To Waypoint_count
            If Waypoints(i, 0) = "TIMECRUIS" Then
                Индекс_точки_завешения_набора = i
            End If
            If Waypoints(i, 0) = "TIMEDSCNT" Then
                Индекс_точки_начала_снижения = i
            End If
        Next
    End Sub
    ''' <summary>
    ''' A row counts as ahead when its bearing from the aircraft lies within 90° either side of the
    ''' heading. Heading 350 and bearing 20 give 30 after wrapping, so ahead; bearing 170 gives 180,
    ''' so behind. Exactly 90 or 270 counts as ahead.
    ''' </summary>
    Public Function Точка_впереди(ByVal Индекс_точки As Integer) As Boolean
        Точка_впереди = False
        Dim Угол_впереди As Integer = 90
        Dim Курс_на_точку_Маршрута As Integer = Курс_на_точку(s2.Latitude, s2.Longitude, Waypoints(Индекс_точки, 1), Waypoints(Индекс_точки, 2)) - s1.Heading
        If Курс_на_точку_Маршрута < 0 Then Курс_на_точку_Маршрута += 360
        If Курс_на_точку_Маршрута > Угол_впереди And Курс_на_точку_Маршрута < 360 - Угол_впереди Then
            Return False
        Else
            Return True
        End If
    End Function

    ''' <summary>
    ''' The same test against the route's overall bearing: within 90° of it counts as flying along
    ''' the plan.
    ''' </summary>
    Public Function Летим_в_направлении_плана_полета() As Boolean
        Dim Угол_сравнения As Integer = Направление_плана_полета - s1.Heading
        If Угол_сравнения < 0 Then Угол_сравнения += 360
        If Угол_сравнения > 90 And Угол_сравнения < 270 Then
            Return False
        Else
            Return True
        End If
    End Function
    ''' <summary>
    ''' Counts rows 1 to Waypoint_count that lie ahead; the departure row is not counted.
    ''' </summary>
    Public Function Количество_точек_впереди() As Integer
        Dim Количество As Integer = 0
        For i = 1 To Waypoint_count
            If Точка_впереди(i) Then
                Количество += 1
            End If
        Next
        Return Количество
    End Function
    ''' <summary>
    ''' Picks the row the aircraft is heading to next. First every row's distance from the aircraft
    ''' goes into column 5. The case then depends on whether the last row is ahead and whether the
    ''' heading follows the plan. In each case the nearest qualifying row wins, starting from a 14
    ''' 000 km bound, and if none qualifies the previous index is kept.
    ''' </summary>
    Public Sub Нахождение_Индекса_следующей_точки_маршрута()
        For i = 0 To Waypoint_count
            Waypoints(i, 5) = Дистанция(s2.Latitude, s2.Longitude, Waypoints(i, 1), Waypoints(i, 2))
        Next
        Dim Предыдущее_расстояние As Integer = 14000
        ' Last row ahead and heading along the plan: the nearest row ahead wins. The destination
        ' is taken only once it is the sole row left ahead, so intermediate rows are not skipped.
        If Точка_впереди(Waypoint_count) Then
            If Летим_в_направлении_плана_полета() Then
                Вариант_положения_самолета_относительно_плана = "1_1 Это самый обычный штатный случай, самолет летит по плану полета"
                For i = 0 To Waypoint_count
                    If Точка_впереди(i) And Waypoints(i, 5) < Предыдущее_расстояние Then
                        If Not (i = Waypoint_count And Количество_точек_впереди() > 1) Then
                            Предыдущее_расстояние = Waypoints(i, 5)
                            Индекс_следующей_точки_маршрута = i
                        End If
                    End If
                Next
            Else
                Вариант_положения_самолета_относительно_плана = "1_2 Самолет заходит на полосу с обратным курсом"
                ' Last row ahead but heading against the plan: the nearest row ahead beyond the
                ' previous target, so rows already passed are not picked again.
                For i = 0 To Waypoint_count
                    If Точка_впереди(i) And Waypoints(i, 5) < Предыдущее_расстояние And i > Предыдущая_точка_маршрута Then
                        Предыдущее_расстояние = Waypoints(i, 5)
                        Индекс_следующей_точки_маршрута = i
                    End If
                Next
            End If
        Else
            ' Last row behind and heading along the plan: the nearest row still ahead if any,
            ' otherwise the nearest one behind.
            If Летим_в_направлении_плана_полета() Then
                Вариант_положения_самолета_относительно_плана = "2_2 Самолет пролетел аэропорт назначения, но еще не развернулся"
                'Проверяем, может впереди еще есть аэропорт
                If Количество_точек_впереди() > 0 Then
                    For i = 0 To Waypoint_count
                        If Точка_впереди(i) And Waypoints(i, 5) < Предыдущее_расстояние Then
                            Предыдущее_расстояние = Waypoints(i, 5)
                            Индекс_следующей_точки_маршрута = i
                        End If
                    Next
                Else
                    For i = 0 To Waypoint_count
                        If Not Точка_впереди(i) And Waypoints(i, 5) < Предыдущее_расстояние Then
                            Предыдущее_расстояние = Waypoints(i, 5)
                            Индекс_следующей_точки_маршрута = i
                        End If
                    Next
                End If
            Else
                Вариант_положения_самолета_относительно_плана = "2_1 Самолет развернулся не долетев до назначения либо взлетает в направлении, обратном направлению плана полета."
                ' Last row behind and heading against the plan: the nearest row behind.
                For i = 0 To Waypoint_count
                    If Not Точка_впереди(i) And Waypoints(i, 5) < Предыдущее_расстояние Then
                        Предыдущее_расстояние = Waypoints(i, 5)
                        Индекс_следующей_точки_маршрута = i

                    End If
                Next
            End If
        End If
    End Sub
    ''' <summary>
    ''' Another way to pick the next row, using the column 5 distances from the last fill. It takes
    ''' the nearest row ahead among rows 1 onward, or the nearest of all when none is ahead; the
    ''' last row is the default.
    ''' </summary>
    Public Function Индекс_след_точки_маршрута_своими_средствами() As Integer
        Индекс_след_точки_маршрута_своими_средствами = Waypoint_count
        Dim Предыдущее_расстояние As Integer = 14000
        Dim Счетчик_объектов_впереди_меньше_чем_14000 As Integer = 0
        For i = 1 To Waypoint_count
            If Точка_впереди(i) And Waypoints(i, 5) < Предыдущее_расстояние Then
                Предыдущее_расстояние = Waypoints(i, 5)
                Индекс_след_точки_маршрута_своими_средствами = i
                Счетчик_объектов_впереди_меньше_чем_14000 += 1
            End If
        Next
        'Мы вне плана полета находимся.
        If Счетчик_объектов_впереди_меньше_чем_14000 = 0 Then
            Предыдущее_расстояние = 14000
            For i = 1 To Waypoint_count
                If Waypoints(i, 5) < Предыдущее_расстояние Then
                    Предыдущее_расстояние = Waypoints(i, 5)
                    Индекс_след_точки_маршрута_своими_средствами = i
                End If
            Next
        End If
    End Function
    ''' <summary>
    ''' True when the bearings from the aircraft to two rows differ by more than 90°, measured the
    ''' short way round. 10° and 200° differ by 190, taken as 170, so True.
    ''' </summary>
    Public Function Угол_тупой(ByVal Точка1 As Integer, ByVal Точка2 As Integer) As Boolean
        Dim Курс_на_точку_1 As Integer = Курс_на_точку(s2.Latitude, s2.Longitude, Waypoints(Точка1, 1), Waypoints(Точка1, 2))
        Dim Угол_впереди As Integer = Math.Abs(CInt(Курс_на_точку(s2.Latitude, s2.Longitude, Waypoints(Точка2, 1), Waypoints(Точка2, 2))) - Курс_на_точку_1)
        If Угол_впереди > 180 Then Угол_впереди = 360 - Угол_впереди
        If Угол_впереди > 90 Then
            Return True
        Else
            Return False
        End If
    End Function
    ''' <summary>
    ''' Redraws the top-of-descent clock. While the next row is at or before TIMEDSCNT and the
    ''' aircraft moves, the distance is the aircraft-to-next-row distance plus the legs from there
    ''' to TIMEDSCNT, and whole minutes follow from ground speed. 100 km at 300 kt is 54 nm, 10.8
    ''' minutes, stored as 11 and shown as 00:11. Otherwise the clock is cleared and 00:00 shown.
    ''' </summary>
    Public Sub Расчет_времени_до_точки_начала_снижения()
        If MainWindowInstance.Часы.Children.Count > 0 Then
            MainWindowInstance.Часы.Children.Clear()
        End If
        Dim Дистанция_далекая As Double
        If Индекс_следующей_точки_маршрута <= Индекс_точки_начала_снижения And s1.Ground_Velocity > 0 Then
            For Индекс_для_цикла = Индекс_следующей_точки_маршрута + 1 To Индекс_точки_начала_снижения
                Дистанция_далекая += Waypoints(Индекс_для_цикла, 4)
            Next
            Dim Дистанция_до_точки_начала_снижения As Double = Дистанция_далекая + Waypoints(Индекс_следующей_точки_маршрута, 5)

            '================================================время до точки снижения основная секция=======================================================
            Try
                Время_до_точки_начала_снижения = Дистанция_до_точки_начала_снижения * 0.539957 / s1.Ground_Velocity * 60
            Catch
            End Try
            If Время_до_точки_начала_снижения > 0 Then
                MainWindowInstance.TOD.Text = Форматированное_время(Время_до_точки_начала_снижения * 60)
            Else
                MainWindowInstance.TOD.Text = "00:00"
            End If
            Количество_секторов = (Время_до_точки_начала_снижения - 1) * 5 'По 12 секунд условно каждый сектор
            ' Sectors are 1.21° each, start at the minute hand and come five per minute, about 6°
            ' per minute like the hand itself. The arc's end thus marks roughly when the minute
            ' hand reaches the top of descent; the cap of 300 is just over a full turn.
            If Количество_секторов > 300 Then Количество_секторов = 300
            For i = 0 To Количество_секторов
                Dim Path_sectors As New Shapes.Path
                Path_sectors.Data = MainWindowInstance.FindResource("Сектор")
                Path_sectors.Fill = New SolidColorBrush(Color.FromRgb(117, 119, 141))
                ' Rotated about (35, 35), the centre of the clock face.
                Path_sectors.RenderTransform = New RotateTransform(i * 1.21 + Угол_минутной_стрелки_для_время_TOD, 35, 35)
                MainWindowInstance.Часы.Children.Add(Path_sectors)
            Next
        Else
            MainWindowInstance.TOD.Text = "00:00"
            If MainWindowInstance.Часы.Children.Count > 0 Then
                MainWindowInstance.Часы.Children.Clear()
            End If
        End If
    End Sub
    ''' <summary>
    ''' Vertical speed needed to reach the next row's planned altitude: height difference in feet ×
    ''' ground speed ÷ (distance in nm × 60). Descending 3000 ft over 10 nm at 300 kt needs −1500
    ''' ft/min, and the band then spans 23 to 25 on the VS slider's 40 + fpm ÷ 100 scale. Nothing
    ''' changes when distance or speed is zero.
    ''' </summary>
    Public Sub Расчет_нужной_вертикальной_скорости()
        Dim Перепад_высоты As Integer = Waypoints(Индекс_следующей_точки_маршрута, 3) - s2.Altitude
        Dim Дистанция_далекая As Double = Waypoints(Индекс_следующей_точки_маршрута, 5) * 0.539957
        If Дистанция_далекая > 0 And s1.Ground_Velocity > 0 Then
            Dim Vs_нужная As Double = 0
            Try
                Vs_нужная = Перепад_высоты * s1.Ground_Velocity / (Дистанция_далекая * 60)
            Catch
            End Try
            MainWindowInstance.VSmy.Text = CInt(Vs_нужная)
            MainWindowInstance.VSSlider.SelectionStart = 38 + Vs_нужная / 100
            MainWindowInstance.VSSlider.SelectionEnd = 40 + Vs_нужная / 100
        End If
    End Sub
    ''' <summary>
    ''' Returns the index on the last waypoint line of the plan file, so 5 when the last such line
    ''' starts waypoint.5=. It returns 0 when the file is missing or has no waypoint lines. The file
    ''' is read as Windows-1251.
    ''' </summary>
    Public Function Количество_точек_в_плане_текущее() As Integer
        Количество_точек_в_плане_текущее = 0
        If File.Exists(Файл_плана_полета) Then
            Dim Кодировка As Encoding = Encoding.GetEncoding(1251)
            Dim sr As New StreamReader(Файл_плана_полета, Кодировка)
            Try
                Do While sr.Peek <> -1
                    Dim ReadLineS As String = sr.ReadLine()
                    If ReadLineS.StartsWith("waypoint.") Or ReadLineS.StartsWith("Waypoint.") Then
                        Dim Waypoint() As String = ReadLineS.Split(",")
                        Количество_точек_в_плане_текущее = Val(Waypoint(0).Replace("Waypoint.", "").Replace("waypoint.", "").Replace("=", ""))
                    End If
                Loop
                sr.Close()
            Catch ex As Exception
                Добавление_записи_в_лог("Exception ReadFlightplan step 4: " & ex.Message)
            End Try
        End If
    End Function
    ''' <summary>
    ''' Loads FHP.FLT into Waypoints and builds the profile. Lines supply the ATC cruise level,
    ''' departure and destination identifiers, and one waypoint per waypoint.N line. Fields split on
    ''' commas: name from field 1, or field 3 if that is empty; latitude field 5, longitude field 6,
    ''' altitude field 7. Legs and total length follow, then a cruise level, the TIMECRUIS and
    ''' TIMEDSCNT rows, the scales and the drawing.
    ''' </summary>
    Public Sub Читаем_план_полета()
        MainWindowInstance.Первое_включение_информации_об_аэропорте = False
        If File.Exists(Файл_плана_полета) Then

            Dim Кодировка As Encoding = Encoding.GetEncoding(1251)
            Dim sr As New StreamReader(Файл_плана_полета, Кодировка)
            Array.Clear(Waypoints, 0, 100)
            Waypoint_count = 0
            TrackLine_count = -1
            Waypoint_label_count = -1
            Try
                Do While sr.Peek <> -1
                    Dim ReadLineS As String = sr.ReadLine()
                    If ReadLineS.StartsWith("cruising_altitude") Then
                        cruising_altitude_ATC = Val(ReadLineS.Replace("cruising_altitude=", ""))
                    End If
                    If ReadLineS.StartsWith("departure_id") Then
                        Dim tempval As String() = ReadLineS.Replace("departure_id=", "").Split(",")
                        departure_id = tempval(0)
                    End If
                    If ReadLineS.StartsWith("destination_id") Then
                        Dim tempval As String() = ReadLineS.Replace("destination_id=", "").Split(",")
                        destination_id = tempval(0)
                    End If
                    If ReadLineS.StartsWith("waypoint.") Or ReadLineS.StartsWith("Waypoint.") Then
                        Dim Waypoint() As String = ReadLineS.Split(",")
                        ' waypoint.3=… goes to row 3, so rows are placed by their number, not by
                        ' line order, and Waypoint_count ends as the last line's number.
                        Waypoint_count = Val(Waypoint(0).Replace("Waypoint.", "").Replace("waypoint.", "").Replace("=", ""))
                        Waypoints(Waypoint_count, 0) = Trim(Waypoint(1))
                        If Waypoints(Waypoint_count, 0) = "" Then
                            Waypoints(Waypoint_count, 0) = Trim(Waypoint(3))
                        End If
                        Waypoints(Waypoint_count, 0) = Waypoints(Waypoint_count, 0).Replace("РЎРІРѕРё РЅР°СЃС?СЂРѕР?РєРё", "UserWP")
                        ' Coordinates are stored in radians.
                        Waypoints(Waypoint_count, 1) = градусы_в_радианы(град_мин_в_дес_дробь(Waypoint(5)))
                        Waypoints(Waypoint_count, 2) = градусы_в_радианы(град_мин_в_дес_дробь(Waypoint(6)))
                        Waypoints(Waypoint_count, 3) = Val(Waypoint(7))
                    End If
                Loop
                sr.Close()
            Catch ex As Exception
                sr.Close()
                Добавление_записи_в_лог("Exception ReadFlightplan step 4: " & ex.Message)
            End Try

            If Waypoint_count > 0 Then

                'рассчитываем расстояния между промежуточными точками: Waypoints(i, 4)
                For i = 1 To Waypoint_count
                    Waypoints(i, 4) = Дистанция(Waypoints(i - 1, 1), Waypoints(i - 1, 2), Waypoints(i, 1), Waypoints(i, 2))
                Next

                'Подсчет общей протяженности маршрута
                Общая_протяженность_км = 1
                For i = 1 To Waypoint_count
                    Общая_протяженность_км += Waypoints(i, 4)
                Next

                'найдено cruising_altitude по максимальной высоте
                cruising_altitude = Нахождение_эшелона_по_максимальной_высоте()
                ' Caps cruise for short routes at 1000 ft per 6 nm. A 101 km route is 54.5 nm,
                ' allowing about 9090 ft, so a 35 000 ft plan becomes floor(54.5 × 10 ÷ 60) × 1000
                ' = 9000 ft. That drops to 6000 after the 3000 ft cut that applies above 5000.
                If (Общая_протяженность_км * 0.539957 * 1000 / 6) < Val(cruising_altitude) Then
                    cruising_altitude = Math.Floor(Общая_протяженность_км * 0.539957 * 10 / 60) * 1000
                    If cruising_altitude > 5000 Then
                        cruising_altitude -= 3000
                    End If
                End If
                ' A cruise of 0 ft, from a route under about 6 nm or a plan with no altitude above
                ' 0, leaves no profile to build: the previous one is cleared and nothing is drawn.
                If cruising_altitude = 0 Then
                    План_полета_нарисован = False
                    Очищаем_экран_от_предыдущего_плана()
                    Exit Sub
                End If

                '------------------------------------------------------------------------
                'Working on Climb and Descend phases
                Удаление_индексов_точек_набора_и_снижения()
                Коррекция_профиля_подъема()
                Коррекция_профиля_снижения()
                Нахождение_индексов_точек_набора_и_снижения()
                Направление_плана_полета = Курс_на_точку(Waypoints(0, 1), Waypoints(0, 2), Waypoints(Waypoint_count, 1), Waypoints(Waypoint_count, 2))
                Множитель_по_широте = 311 / Общая_протяженность_км
                Множитель_по_высоте = 70 / cruising_altitude
                Рисуем_профиль_плана_полета()
                План_полета_нарисован = True
            End If
        End If
    End Sub
    ''' <summary>
    ''' Animation tick. During the load pause it counts Тик_SimStart up; one tick before the end it
    ''' clears the track line and, with no plan, refreshes nearest airports. After the pause, with a
    ''' sim plan and a valid position, Тик cycles 0 to 9. On 8 the sim saves the flight while a
    ''' change is pending; on 9 the file is compared and reread if needed and the plane, track,
    ''' arrow, DIS, ETA and needed vertical speed update.
    ''' </summary>
    Private Sub Timer_Plane_icon_anim_Tick(sender As Object, e As EventArgs) Handles Timer_Plane_icon_anim.Tick


        If Тик_SimStart = Пауза_на_время_загрузки_сима - 1 Then
            If Waypoint_count = 0 Then
                MainWindowInstance.Таблица_полос.Children.Clear()

                Try
                    Заполняем_массив_NearestApt_из_ARPT_RWY()
                Catch ex As Exception
                    Добавление_записи_в_лог("Exception Try fill_arrow_NearestApt_из_ARPT_RWY(): " & ex.Message)
                End Try
                If MainWindowInstance.ЭкранVT.Visibility = Visibility.Visible Then
                    MainWindowInstance.ЭкранVT.Visibility = Visibility.Collapsed
                    MainWindowInstance.ЭкранAPTINFO.Visibility = Visibility.Visible
                End If
            End If
            Очищаем_экран_trackline()
        End If

        If Тик_SimStart < Пауза_на_время_загрузки_сима Then Тик_SimStart += 1

        'только после включения питания размещаем план, таймер не тикает пока перемещается
        If Тик_SimStart > Пауза_на_время_загрузки_сима - 1 And s1.Number_of_waypoints > 0 And Сим_в_игре() Then
            Select Case Тик
                Case 8
                    ' Saving on tick 8 and reading on tick 9 gives the sim one tick to write the
                    ' file. After 15 checks with no difference the save stops until the next count
                    ' change resets the counter.
                    If Изменилось_количество_точек And Ждем_что_пользователь_согласует_изменение_плана < 15 Then
                        If Not Directory.Exists(Appfolder) Then Directory.CreateDirectory(Appfolder)
                        If fsx_simconnect IsNot Nothing Then
                            Try
                                fsx_simconnect.FlightSave(Файл_плана_полета, 1, "", 0) ' Вместо обновления плана использую перезаписывание файла плана  FHP.FLT
                            Catch ex As Exception
                            End Try
                        End If
                    End If
                ' The file's last waypoint index is compared with the row count snapshotted when
                ' the change arrived. A difference means a new plan and triggers a reread;
                ' otherwise the wait counter grows.
                Case 9
                    'Если количество точек в симе изменилось, и пилот не согласовал изменение счтем что он не будет согласовывать, а продолжать лететь
                    If Изменилось_количество_точек And Ждем_что_пользователь_согласует_изменение_плана < 15 Then
                        'определяем откуда FHP получил изменение количества точек плана (варианты: 1. пилот изменил план FHP;
                        '2. Выбрал новый план из списка; 3. Пилот изменил план в сим-коннект, 4. Пилот перезагрузил панель)
                        'Первый вариант будет не редким, а частым когда пилот в FHP Нажал "ПРИМЕНИТЬ", в этом случае сим-коннект получает информацию
                        'об изменении количества точек в плане полета. Таким образом FHP не нужно реагировать на изменение количества точек, когда
                        'пилот внес изменения в план в FHP
                        If Количество_точек_в_плане_текущее() <> Waypoint_count_текущее Then
                            Читаем_план_полета()
                            Изменилось_количество_точек = False
                            Ждем_что_пользователь_согласует_изменение_плана = 0
                        Else
                            Ждем_что_пользователь_согласует_изменение_плана += 1
                        End If
                    End If
                    If План_полета_нарисован Then
                        Нахождение_Индекса_следующей_точки_маршрута()
                        If Индекс_следующей_точки_маршрута_предыдущего_тика <> Индекс_следующей_точки_маршрута Then
                            Предыдущая_точка_маршрута = Индекс_следующей_точки_маршрута_предыдущего_тика
                        End If
                        Индекс_следующей_точки_маршрута_предыдущего_тика = Индекс_следующей_точки_маршрута
                        ' Distance flown along the plan in km: the legs through the next row minus
                        ' the aircraft's distance to it. With 200 km of legs and the next row 30
                        ' km away, 170 km × 0.622 px/km + 7 puts the plane at x 113.
                        Dim s As Integer = 0
                        For i = 0 To Индекс_следующей_точки_маршрута
                            s += Waypoints(i, 4)
                        Next
                        Dim Смещение_влево As Integer = s - Waypoints(Индекс_следующей_точки_маршрута, 5)
                        Смещение_влево = CInt(Смещение_влево * Множитель_по_широте) + 7
                        ' Height in pixels on the same scale as the profile.
                        Dim Смещение_вверх As Integer = s2.Altitude * Множитель_по_высоте
                        Dim Группа_для_преобразований As TransformGroup = New TransformGroup
                        Группа_для_преобразований.Children.Add(New RotateTransform(-s2.Угол_кабрирования, 0, -1))
                        ' Facing the next row keeps the icon pointing right. Otherwise it is
                        ' mirrored, and the translation uses +7 instead of −7 to make up for the
                        ' flip.
                        If Точка_впереди(Индекс_следующей_точки_маршрута) Then
                            Группа_для_преобразований.Children.Add(New TranslateTransform(Смещение_влево - 7, Смещение_вверх))
                        Else
                            Группа_для_преобразований.Children.Add(New ScaleTransform(-1, 1))
                            Группа_для_преобразований.Children.Add(New TranslateTransform(Смещение_влево + 7, Смещение_вверх))
                        End If
                        MainWindowInstance.Plane_icon.RenderTransform = Группа_для_преобразований
                        TrackLine(Смещение_влево, Смещение_вверх)
                        ' Only the next row's arrow is shown, so Waypoint_arrow_arr must hold an
                        ' element for every row; Рисуем_профиль_плана_полета creates them.
                        For i = 0 To Waypoint_count
                            Waypoint_arrow_arr(i).Visibility = Visibility.Collapsed
                        Next
                        Waypoint_arrow_arr(Индекс_следующей_точки_маршрута).Visibility = Visibility.Visible
                        ' Remaining distance in km: to the next row plus every leg after it. DIS
                        ' shows it in nm and ETA is the time at ground speed, so 540 km is 291.6
                        ' nm, 58 minutes at 300 kt, shown 00:58.
                        Dim Таблица_расстояний_к_точкам_маршрута As Integer = Дистанция_от_точки_до_конца_маршрута(Индекс_следующей_точки_маршрута) + Waypoints(Индекс_следующей_точки_маршрута, 5)
                        MainWindowInstance.DIS.Text = CInt(Таблица_расстояний_к_точкам_маршрута * 0.539957)
                        Try
                            If s1.Ground_Velocity > 0 Then
                                MainWindowInstance.ETA.Text = Форматированное_время(Таблица_расстояний_к_точкам_маршрута * 0.539957 * 3600 / s1.Ground_Velocity)
                            End If
                        Catch ex As Exception
                        End Try
                        Расчет_нужной_вертикальной_скорости()
                    End If

            End Select
        End If

        ' Тик wraps from 9 to 0, so each step of the cycle comes once every ten ticks.
        If Тик < 9 Then Тик += 1 Else Тик = 0
        If Тик_SimStart > Пауза_на_время_загрузки_сима - 1 And MainWindowInstance.ЭкранTCAS.Visibility = Visibility.Visible Then TCAS()
    End Sub
    ''' <summary>
    ''' Watchdog. Any aircraft reply since the previous tick sets Связь_с_симом_есть; if none came,
    ''' Timer_load is re-armed to close or reopen the connection. The flag is cleared each time, so
    ''' every interval must see fresh data.
    ''' </summary>
    Private Sub Timer_восстановление_соединения_с_симом_Tick(sender As Object, e As EventArgs) Handles Timer_восстановление_соединения_с_симом.Tick
        If Not Связь_с_симом_есть Then
            Timer_load.Enabled = True
        End If
        Связь_с_симом_есть = False
    End Sub
    ''' <summary>
    ''' Appends a line stamped HH:MM:SS to FHP_log.log on the desktop when logging is on; the writer
    ''' is opened and closed on each call.
    ''' </summary>
    Public Sub Добавление_записи_в_лог(ByVal Строка As String)
        If logging Then
            Dim objWriter As New System.IO.StreamWriter(Путь_к_логу, True)
            objWriter.WriteLine(Format(Date.Now.Hour, "00") & ":" & Format(Date.Now.Minute, "00") & ":" & Format(Date.Now.Second, "00") & " " & Строка)
            objWriter.Close()
        End If
    End Sub

End Class
