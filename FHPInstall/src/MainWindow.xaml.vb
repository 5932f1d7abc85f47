Imports System.IO
Imports System.Net
Imports System.Runtime.InteropServices
Imports System.Windows
Imports System.Windows.Media

''' <summary>
''' Installer window that moves the user through the agreement, e-mail and key activation, folder
''' choice and installation. The handlers share state in its fields, chiefly the install path and
''' the list of files to copy.
''' </summary>
Public Class MainWindow

    ''' <summary>
    ''' Compared, after the one-character shift of Шифрование_строки, with records 3 and 4 of the
    ''' settings file, and compared as plain text with column 5 of the install statistics.
    ''' </summary>
    Private ReadOnly Имя_пользователя As String = Environment.UserName
    ''' <summary>
    ''' Used the same way as the user name, against record 4 and against column 6 of the install
    ''' statistics.
    ''' </summary>
    Private ReadOnly Имя_компьютера As String = Environment.MachineName
    ''' <summary>
    ''' A random-access file of 154-byte records: record 1 is the install path, and records 3 and 4
    ''' are the shifted user and computer names.
    ''' </summary>
    Private ReadOnly Файл_настроек As String = Environment.GetEnvironmentVariable("appdata") & "\AlmeTo\FHP\FHPsettings.bin"
    Private ReadOnly AssemblyVersion As String = My.Application.Info.Version.ToString
    ''' <summary>
    ''' Holds the default folder until one of these replaces it: record 1 of the settings file on a
    ''' repeat install, the folder dialog, or the text box when Install is clicked.
    ''' </summary>
    Private Путь_установки As String = Environment.GetEnvironmentVariable("ProgramFiles") & "\AlmeTo\FlightHelpPanel"
    ''' <summary>
    ''' Start-menu folder under Programs where the program and uninstall shortcuts are placed.
    ''' </summary>
    Private Пуск_программы As String = Environment.GetFolderPath(Environment.SpecialFolder.Programs) & "\AlmeTo\FlightHelpPanel"
    ''' <summary>
    ''' Room for 10001 paths. Get_Directories fills it from index 0, and Копирование_файлов_и_папок
    ''' trims it to the number found.
    ''' </summary>
    Private Массив_путей(10000) As String
    ''' <summary>
    ''' The next free index in Массив_путей, which is also the number of files collected so far.
    ''' </summary>
    Private Количество_файлов As UInteger = 0

    ''' <summary>
    ''' This is the first step of a new installation: the agreement panel is replaced by the
    ''' activation panel.
    ''' </summary>
    Private Sub cmdAcceptAgreement(sender As Object, e As RoutedEventArgs)

        Eula.Visibility = Visibility.Hidden
        ActivationPanel.Visibility = Visibility.Visible

    End Sub

    ''' <summary>
    ''' Opens the Russian-language key page when the geolocation reply starts with "Russia", and the
    ''' English page otherwise. An empty reply from a failed lookup therefore leads to English.
    ''' </summary>
    Private Sub cmdGetRegKey(sender As Object, e As Input.MouseButtonEventArgs)
        If Страна_город().StartsWith("Russia") Then
            Process.Start("http://fhp.velradex.ru/ru/")
        Else
            Process.Start("http://fhp.velradex.ru/en/")
        End If
    End Sub

    ''' <summary>
    ''' The Finish button becomes visible only once the installation steps have completed.
    ''' </summary>
    Private Sub cmdFinish(sender As Object, e As RoutedEventArgs) Handles BtnFinish.Click
        Close()
    End Sub

    ''' <summary>
    ''' On a repeat install by the same user on the same computer, the agreement and activation are
    ''' skipped and the folder panel opens with the stored path. In both cases any running copy of
    ''' the program is then ended.
    ''' </summary>
    Public Sub New()

        InitializeComponent()
        Window.Title = "AlmeTo Flight Help Panel v." & AssemblyVersion & " Installer"
        ' Проверяем первичная ли это установка
        If Первичная_установка() = False Then
            ' Считывание путей установки
            Eula.Visibility = Visibility.Hidden
            ' Opens with the same 154-byte record length used to write the file, so that record 1
            ' is read back as the stored install path.
            FileOpen(1, Файл_настроек, OpenMode.Random, , , 154)
            FileGet(1, Путь_установки, 1)
            FileClose(1)
            SelectFolder.Visibility = Visibility.Visible
            TextboxSelectFolder.Text = Путь_установки
        End If
        ' Runs on both paths, so the box shows either the default folder or the stored one.
        TextboxSelectFolder.Text = Путь_установки
        Закрываем_FHP_если_открыто()

    End Sub

    ''' <summary>
    ''' Returns False only when the file exists and records 3 and 4 equal the shifted current names.
    ''' A file with other names is deleted, so a settings file from another user or machine counts
    ''' as a first install and is written anew.
    ''' </summary>
    Public Function Первичная_установка() As Boolean

        If File.Exists(Файл_настроек) Then
            Dim Настройки_Имя_пользователя, Настройки_Имя_компьютера As String
            FileOpen(1, Файл_настроек, OpenMode.Random, , , 154)
            FileGet(1, Настройки_Имя_пользователя, 3)
            FileGet(1, Настройки_Имя_компьютера, 4)
            FileClose(1)
            ' Example: the user name "Ann" is stored as "Boo", so that is the value compared here.
            If Настройки_Имя_пользователя = Шифрование_строки(Имя_пользователя) And Настройки_Имя_компьютера = Шифрование_строки(Имя_компьютера) Then
                Return False
            Else
                ' Deleting the file matters because Создание_файла_конфигурации writes only when
                ' no file exists.
                File.Delete(Файл_настроек)
                Return True
            End If
        Else
            Return True
        End If

    End Function

    Public Function Емейл_корректный() As Boolean

        ' InStr returns 0 when a character is absent. Or over these integers and Booleans is
        ' nonzero as soon as any single test hits, and that makes the whole condition true.
        If InStr(TextBoxEmail.Text, "@") = 0 Or InStr(TextBoxEmail.Text, ".") = 0 Or InStr(TextBoxEmail.Text, Chr(34)) Or InStr(TextBoxEmail.Text, "/") Or InStr(TextBoxEmail.Text, "\") Or InStr(TextBoxEmail.Text, "&") Or InStr(TextBoxEmail.Text, "?") Or InStr(TextBoxEmail.Text, ";") Or InStr(TextBoxEmail.Text, ":") Or InStr(TextBoxEmail.Text, "$") Or InStr(TextBoxEmail.Text, "#") Or InStr(TextBoxEmail.Text, "'") Then
            Return False
        Else
            Return True
        End If

    End Function

    ''' <summary>
    ''' Returns 1 for a key starting with "SM" and 2 for one starting with "YM", but only when the
    ''' key is exactly 11 characters long; otherwise it returns 0. For example, "SM123456789" gives
    ''' 1 and "SM12345678" gives 0.
    ''' </summary>
    Public Function Тип_ключа() As UInteger

        If Len(TextBoxSN.Text) = 11 Then
            If TextBoxSN.Text.StartsWith("SM") Then
                Return 1
            ElseIf TextBoxSN.Text.StartsWith("YM") Then
                Return 2
            End If
        End If
        Return 0

    End Function

    ''' <summary>
    ''' Returns the geolocation reply "country,city" as one line, with line breaks stripped, or an
    ''' empty string if the request fails. Callers only test whether it starts with "Russia".
    ''' </summary>
    Public Function Страна_город() As String

        ' Setting Proxy to Nothing sends the request directly, without the system proxy.
        Dim wc As New WebClient() With {.Proxy = Nothing}
        wc.Encoding = System.Text.Encoding.UTF8
        Dim url As String = "http://ip-api.com/csv/?fields=country,city"
        Dim результат As String = String.Empty

        Try
            результат = wc.DownloadString(url).Replace(vbCrLf, "").Replace(vbCr, "").Replace(vbLf, "")
        Catch ex As System.Exception

        End Try

        Return результат

    End Function

    ''' <summary>
    ''' The checks run in this order: e-mail format, key format, the key list on the server, then
    ''' the installation count. The first failure marks the field red and stops, and the folder
    ''' panel appears only when every check passes.
    ''' </summary>
    Private Sub cmdActivationClick(sender As Object, e As RoutedEventArgs)

        '' Проверяем емейл и ключ на корректность ввода
        If Емейл_корректный() = True Then
            BorderEmail.BorderBrush = New SolidColorBrush(Color.FromRgb(199, 200, 201))
            WarningTextEmail.Visibility = Visibility.Hidden
            If Тип_ключа() = 0 Then
                BorderKey.BorderBrush = New SolidColorBrush(Colors.Red)
                WarningTextKeyIncorrect.Visibility = Visibility.Visible
                WarningTextKeyInvalid.Visibility = Visibility.Hidden
                Exit Sub
            End If
        Else
            BorderEmail.BorderBrush = New SolidColorBrush(Colors.Red)
            WarningTextEmail.Visibility = Visibility.Visible
            Exit Sub
        End If
        ' Проверяем ключ на действительность
        BorderKey.BorderBrush = New SolidColorBrush(Color.FromRgb(199, 200, 201))
        WarningTextKeyIncorrect.Visibility = Visibility.Hidden
        WarningTextKeyInvalid.Visibility = Visibility.Hidden
        ' If the download failed, Ключ_действительный has already set the warning text to the
        ' connection message, so the Else branch shows that message instead of the default one.
        If Ключ_действительный() = True Then
            If Количество_установок_превышено() = True Then
                BorderKey.BorderBrush = New SolidColorBrush(Colors.Red)
                WarningTextKeyIncorrect.Visibility = Visibility.Hidden
                WarningTextKeyInvalid.Text = "Exceeded the number of installations"
                WarningTextKeyInvalid.Visibility = Visibility.Visible
            Else
                ActivationPanel.Visibility = Visibility.Hidden
                SelectFolder.Visibility = Visibility.Visible
                TextboxSelectFolder.Text = Путь_установки
            End If
        Else
            BorderKey.BorderBrush = New SolidColorBrush(Colors.Red)
            WarningTextKeyIncorrect.Visibility = Visibility.Hidden
            WarningTextKeyInvalid.Visibility = Visibility.Visible
            Exit Sub
        End If

    End Sub

    ''' <summary>
    ''' Downloads the key list for the key's type and returns True when the first 11 characters of
    ''' any line equal the entered key. A failed download leaves the result False and sets the
    ''' connection message.
    ''' </summary>
    Public Function Ключ_действительный() As Boolean

        Dim wc As New WebClient() With {.Proxy = Nothing}
        wc.Encoding = Text.Encoding.UTF8
        Dim baseKeys As String
        ' A type of 0 would fall into the second list, but cmdActivationClick calls this only
        ' after Тип_ключа is nonzero.
        If Тип_ключа() = 1 Then
            baseKeys = "http://fhp.velradex.ru/work/base/simmarketworkkeys.csv"
        Else
            baseKeys = "http://fhp.velradex.ru/work/base/ymworkkeys.csv"
        End If

        Try
            ' Проверяем по базе ключей
            Dim results As String() = (wc.DownloadString(baseKeys)).Split(vbLf)
            Dim line As String
            For Each line In results
                If Microsoft.VisualBasic.Strings.Left(line, 11) = TextBoxSN.Text Then
                    Ключ_действительный = True
                End If
            Next
        Catch ex As System.Exception
            WarningTextKeyInvalid.Text = "Check your Internet connection"
        End Try

    End Function

    ''' <summary>
    ''' Rows in the statistics file are split on semicolons: the key is in column 0, the user in
    ''' column 5 and the computer in column 6. For this key, rows from a different user/computer
    ''' pair are counted, and the result is True once there are more than two; three such rows give
    ''' True. Rows from the current pair never count, so a repeat install on the same machine
    ''' passes. If the download or parsing fails, the result is whatever has been set so far, which
    ''' is False unless already True.
    ''' </summary>
    Public Function Количество_установок_превышено() As Boolean

        Dim wc As New WebClient() With {.Proxy = Nothing}
        wc.Encoding = Text.Encoding.UTF8
        Dim statKeys As String = "http://fhp.velradex.ru/work/base/installstat.csv"

        Try
            ' Проверяем по базе количества установок
            Dim statResults As String() = (wc.DownloadString(statKeys)).Split(vbLf)
            Dim statLine As String
            Dim count As UInteger = 0
            For Each statLine In statResults
                If statLine <> String.Empty Then
                    ' Если файл не пустой. Переменная "statLine" может быть пустая, даже при условии, что "statResults" (файл на сервере) не пустой, т.к. он может иметь последнюю строку с символом перевода строки
                    Dim s() As String = statLine.Split(";")
                    If TextBoxSN.Text = s(0) Then
                        ' Если ключ найден в файле
                        If Not (Имя_пользователя = s(5) And Имя_компьютера = s(6)) Then
                            count += 1 ' Если это очередная установка на другом компе, то увеличиваем счетчик
                        End If
                        If count > 2 Then
                            Количество_установок_превышено = True
                        End If
                    End If
                End If
            Next
        Catch ex As System.Exception

        End Try

    End Function

    ''' <summary>
    ''' The dialog starts in Program Files, and cancelling it keeps the previous path.
    ''' </summary>
    Private Sub cmdBrowse(sender As Object, e As RoutedEventArgs)
        Dim objOFD As New System.Windows.Forms.FolderBrowserDialog
        objOFD.SelectedPath = Environment.GetEnvironmentVariable("ProgramFiles")
        ' Example of the path fix below: choosing a drive root such as "D:\" gives "D:\\" plus the
        ' folder name, and Replace collapses the double backslash to one.
        If objOFD.ShowDialog = Forms.DialogResult.OK Then
            Путь_установки = objOFD.SelectedPath
            ' Взавимости от выбора пути установки проверяем наличие папки FHP и, если нет, то добавляем её к пути установки.
            '    При чем проверяем наличие слова "FHP" в пути нужно, для того чтобы прога не увидела тип в указанном пути и не добавляла бы еще одну папку с тем же названием.
            If InStr(Путь_установки, "FlightHelpPanel") = 0 And InStr(Путь_установки, "FHP") = 0 Then
                Путь_установки &= "\FlightHelpPanel"
                Путь_установки = Путь_установки.Replace("\\", "\")
            End If
            TextboxSelectFolder.Text = Путь_установки
        End If
    End Sub

    ''' <summary>
    ''' Records the new installation by pointing the embedded browser Браузер at the handler, with
    ''' the key, key type, e-mail, geolocation, user, computer, Windows, runtime and framework as
    ''' GET parameters. The values are appended as they stand, and no reply is read here.
    ''' </summary>
    Private Sub Добавление_записи_о_новой_установке()

        Dim CoreString As String = "http://fhp.velradex.ru/work/handler.php"

        Dim sb As String = "Key="
        sb &= TextBoxSN.Text
        sb &= "&KeyType="
        sb &= Тип_ключа()
        sb &= "&Email="
        sb &= TextBoxEmail.Text
        sb &= "&Geo="
        ' This makes a second geolocation request, separate from any earlier one.
        sb &= Страна_город()
        sb &= "&Name="
        sb &= Имя_пользователя
        sb &= "&CompName="
        sb &= Имя_компьютера
        sb &= "&Windows="
        sb &= WindowsVersion()
        sb &= "&UseFwrk="
        sb &= RuntimeInformation.FrameworkDescription
        sb &= "&InstFwrk="
        sb &= GetFrameworkVersionFromRegistry()

        Браузер.Navigate(CoreString & "?" & sb)

    End Sub

    ''' <summary>
    ''' Every running process with the program's process name is killed before the install copies
    ''' over its files.
    ''' </summary>
    Public Sub Закрываем_FHP_если_открыто()

        If Process.GetProcessesByName("FlightHelpPanel").Length > 0 Then
            For Each runProcess As Process In Process.GetProcesses()
                If runProcess.ProcessName = "FlightHelpPanel" Then
                    runProcess.Kill()
                End If
            Next
        End If

    End Sub

    ''' <summary>
    ''' Steps run in this order: fix the path, write the settings, copy files, register the
    ''' uninstall entry, create shortcuts. Первичная_установка must run before
    ''' Создание_файла_конфигурации because it deletes a settings file with mismatched names. Only a
    ''' first install writes a new settings file and reports to the server.
    ''' </summary>
    Private Sub cmdInstallClick(sender As Object, e As RoutedEventArgs)

        Путь_установки = TextboxSelectFolder.Text

        ' Проверяем наличии папки FHP в пути установки и, если нет, то добавляем её к пути установки.
        '    При чем проверяем наличие слова "FHP" в пути нужно, для того чтобы прога не увидела тип в указанном пути и не добавляла бы еще одну папку с тем же названием.
        If InStr(Путь_установки, "FlightHelpPanel") = 0 And InStr(Путь_установки, "FHP") = 0 Then
            Путь_установки &= "\FlightHelpPanel"
            Путь_установки = Путь_установки.Replace("\\", "\")
        End If

        ' Проверяем первичная ли это установка
        If Первичная_установка() = True Then
            ' Если первичная, то создаем папку настроек
            Создание_файла_конфигурации()
            ' Записываем данные по установке на сервер
            Добавление_записи_о_новой_установке()
        Else
            ' Если вторичная, то определяем новый путь установки в файл настроек
            FileOpen(1, Файл_настроек, OpenMode.Random, , , 154)
            ' A repeat install replaces only record 1 and leaves all other records, such as window
            ' position and hotkeys, as they were.
            FilePut(1, Путь_установки, 1) ' Путь установки
            FileClose(1)
        End If
        SelectFolder.Visibility = Visibility.Hidden
        Install_finish.Visibility = Visibility.Visible ' Блок указания прогресса

        ' Сами операции по установке => копируем файлы и папки
        Копирование_файлов_и_папок()

        ' Прописываем пути к файлу удаления в реестр для возможности удаления программы стандартным путем (Панель управления\Программы и компоненты)
        Добавление_записи_в_реестр_на_удаление_программы()

        Dim Ярлык_Рабочий_Стол = System.Environment.GetFolderPath(Environment.SpecialFolder.DesktopDirectory)

        ' Проверяем наличие пути создания ярлыка на рабочем столе и, если такового нет, то создаем его
        If IO.Directory.Exists(Environment.GetFolderPath(Environment.SpecialFolder.Programs)) Then
            ' CreateDirectory does nothing when the folder already exists, so a repeat install
            ' reuses it.
            IO.Directory.CreateDirectory(Пуск_программы)
            ' Создаем ярлык в папке "Программы" (она же в настройках Windows - "Все программы")
            Создание_ярлыка(Пуск_программы, "FlightHelpPanel", Путь_установки & "\" & "FlightHelpPanel.exe")
            Создание_ярлыка(Пуск_программы, "Uninstall FlightHelpPanel", Путь_установки & "\" & "FHPUninstall.exe")
            ' Создаем ярлык на рабочем столе
            Создание_ярлыка(Ярлык_Рабочий_Стол, "FlightHelpPanel", Путь_установки & "\" & "FlightHelpPanel.exe")
            ' В зависимости от страны пользователя создаем ярлык на мануал
            If Страна_город().StartsWith("Russia") Then
                Создание_ярлыка(Пуск_программы, "FlightHelpPanel.User Manual", Путь_установки & "\" & "FHP_User_Manual_RU.pdf")
                Создание_ярлыка(Ярлык_Рабочий_Стол, "FlightHelpPanel.User Manual", Путь_установки & "\" & "FHP_User_Manual_RU.pdf")
            Else
                Создание_ярлыка(Пуск_программы, "FlightHelpPanel.User Manual", Путь_установки & "\" & "FHP_User_Manual_EN.pdf")
                Создание_ярлыка(Ярлык_Рабочий_Стол, "FlightHelpPanel.User Manual", Путь_установки & "\" & "FHP_User_Manual_EN.pdf")
            End If
        End If

        ' The progress bar is collapsed and the Finish button shown once copying, registry and
        ' shortcuts are done.
        TextBlockInstallation.Text = "Installation comlete"
        Прогрессбар.Visibility = Visibility.Collapsed
        BtnFinish.Visibility = Visibility.Visible

    End Sub

    ''' <summary>
    ''' Creates the settings folder, then the file only if it is missing. The file holds 16 records
    ''' of 154 bytes: the path, the e-mail and the shifted names, zeros in records 5 to 9, window
    ''' position 200,200 as Double, a hotkey text and four empty strings.
    ''' </summary>
    Public Sub Создание_файла_конфигурации()

        Dim Папка_настроек As String = Environment.GetEnvironmentVariable("appdata") & "\AlmeTo\FHP"
        ' Создаем папку для хранения Файл_настроек приложения
        If Not IO.Directory.Exists(Папка_настроек) Then
            IO.Directory.CreateDirectory(Папка_настроек)
        End If

        ' Создаем файл Файл_настроек приложения
        If Not File.Exists(Файл_настроек) Then
            ' Т.к. файл бинарный, то можно таким способом создать файл и записать в него пустоту - это создаст файл:
            ' https://www.cyberforum.ru/visual-basic-net/thread172623.html
            FileOpen(1, Файл_настроек, OpenMode.Random, , , 154)

            ' Запись основных блоков кодов настроек:
            FilePut(1, Путь_установки, 1) ' Путь установки => 1
            FilePut(1, TextBoxEmail.Text, 2) ' Почта => 2
            FilePut(1, Шифрование_строки(Имя_пользователя), 3) ' Имя текущего пользователя => 3
            FilePut(1, Шифрование_строки(Имя_компьютера), 4) ' Имя компьютера => 4
            FilePut(1, 0, 5) ' Тип ключа => 5 (не реализовано - 0)
            FilePut(1, 0, 6) ' Количество оставшихся дней => 6 (не реализовано - 0)
            FilePut(1, 0, 7) ' Дата истечения срока действия лицензии => 7 (не реализовано - 0)
            FilePut(1, 0, 8) ' Ключ => 8 (не реализовано - 0)
            FilePut(1, 0, 9) ' Ранимость кода????!!! => 9 (не реализовано - 0)

            FilePut(1, CDbl(200), 10) ' Положение формы: X -> 10
            FilePut(1, CDbl(200), 11) ' Положение формы: Y -> 11
            FilePut(1, "LeftCtrl+X", 12) ' Клавиши показа FHP => 12
            FilePut(1, "", 13) ' Перелистывание НП => 13
            FilePut(1, "", 14) ' Перелистывание ТП => 14
            FilePut(1, "", 15) ' Скролинг ПП => 15
            FilePut(1, "", 16) ' Работа мышки в карте => 16

            FileClose(1)
        End If

    End Sub

    ''' <summary>
    ''' Reads the Release value from the 32-bit registry view of LocalMachine. A missing key or
    ''' value gives the "not detected" text instead of a version.
    ''' </summary>
    Private Function GetFrameworkVersionFromRegistry() As String
        Dim result As String = String.Empty

        Using ndpKey As Microsoft.Win32.RegistryKey = Microsoft.Win32.RegistryKey.OpenBaseKey(Microsoft.Win32.RegistryHive.LocalMachine, Microsoft.Win32.RegistryView.Registry32).OpenSubKey("SOFTWARE\Microsoft\NET Framework Setup\NDP\v4\Full\")

            If (ndpKey IsNot Nothing AndAlso ndpKey.GetValue("Release") IsNot Nothing) Then
                result = CheckFor45PlusVersion(CInt(ndpKey.GetValue("Release")))
            Else
                result = ".NET Framework Version 4.5 or later is not detected."
            End If
        End Using

        Return result
    End Function

    ' Checking the version using >= enables forward compatibility.
    Private Function CheckFor45PlusVersion(releaseKey As Integer) As String
        ' The thresholds are checked from highest to lowest, so the first one reached wins. For
        ' example, 528040 gives "4.8", 461900 gives "4.7.2", and anything below 378389 gives the
        ' "no version" text.
        If (releaseKey >= 533320) Then
            Return "4.8.1 or later"
        ElseIf (releaseKey >= 528040) Then
            Return "4.8"
        ElseIf (releaseKey >= 461808) Then
            Return "4.7.2"
        ElseIf (releaseKey >= 461308) Then
            Return "4.7.1"
        ElseIf (releaseKey >= 460798) Then
            Return "4.7"
        ElseIf (releaseKey >= 394802) Then
            Return "4.6.2"
        ElseIf (releaseKey >= 394254) Then
            Return "4.6.1"
        ElseIf (releaseKey >= 393295) Then
            Return "4.6"
        ElseIf (releaseKey >= 379893) Then
            Return "4.5.2"
        ElseIf (releaseKey >= 378675) Then
            Return "4.5.1"
        ElseIf (releaseKey >= 378389) Then
            Return "4.5"
        Else
            Return "No 4.5 or later version detected"
        End If
    End Function

    ''' <summary>
    ''' Joins the OS name, its version number and the three-letter UI language with spaces.
    ''' </summary>
    Public Function WindowsVersion() As String

        Return My.Computer.Info.OSFullName & " " & My.Computer.Info.OSVersion & " " & My.Computer.Info.InstalledUICulture.ThreeLetterWindowsLanguageName

    End Function

    ''' <summary>
    ''' Raises each character code by one, so "Ann" becomes "Boo" and an empty string stays empty.
    ''' The result is stored in records 3 and 4 and compared in Первичная_установка.
    ''' </summary>
    Public Function Шифрование_строки(ByVal Строка As String) As String

        Dim Зашифрованная_строка As String = ""
        Dim sData As Char
        For Счетчик As Integer = 0 To Len(Строка) - 1
            sData = Строка.Chars(Счетчик)
            sData = ChrW(AscW(sData) + 1)
            Зашифрованная_строка &= sData
        Next
        Return Зашифрованная_строка

    End Function

    ''' <summary>
    ''' The inverse of Шифрование_строки, lowering each character code by one, so "Boo" gives back
    ''' "Ann".
    ''' </summary>
    Public Function Расшифровка_строки(ByVal Строка As String) As String

        Dim Расшифрованная_строка As String = ""
        Dim sData As Char
        For Счетчик As Integer = 0 To Len(Строка) - 1
            sData = Строка.Chars(Счетчик)
            sData = ChrW(AscW(sData) - 1)
            Расшифрованная_строка &= sData
        Next
        Return Расшифрованная_строка

    End Function

    ''' <summary>
    ''' Writes the uninstall entry under LocalMachine so the program is listed in Programs and
    ''' Features, which needs administrator rights. CreateSubKey opens an existing key, so a repeat
    ''' install overwrites the same values.
    ''' </summary>
    Public Sub Добавление_записи_в_реестр_на_удаление_программы()

        My.Computer.Registry.LocalMachine.CreateSubKey("Software\Microsoft\Windows\CurrentVersion\Uninstall\FlightHelpPanel").SetValue("DisplayName", "FlightHelpPanel")
        My.Computer.Registry.LocalMachine.CreateSubKey("Software\Microsoft\Windows\CurrentVersion\Uninstall\FlightHelpPanel").SetValue("DisplayVersion", AssemblyVersion)
        My.Computer.Registry.LocalMachine.CreateSubKey("Software\Microsoft\Windows\CurrentVersion\Uninstall\FlightHelpPanel").SetValue("Publisher", "AlmeTo")
        My.Computer.Registry.LocalMachine.CreateSubKey("Software\Microsoft\Windows\CurrentVersion\Uninstall\FlightHelpPanel").SetValue("UninstallString", Путь_установки & "\" & "FHPUninstall.exe", Microsoft.Win32.RegistryValueKind.ExpandString)
        My.Computer.Registry.LocalMachine.CreateSubKey("Software\Microsoft\Windows\CurrentVersion\Uninstall\FlightHelpPanel").SetValue("DisplayIcon", Путь_установки & "\" & "FHPUninstall.exe")
        ' The string "1" is stored as DWORD 1; together with NoRepair this hides the modify and
        ' repair options.
        My.Computer.Registry.LocalMachine.CreateSubKey("Software\Microsoft\Windows\CurrentVersion\Uninstall\FlightHelpPanel").SetValue("NoModify", "1", Microsoft.Win32.RegistryValueKind.DWord)
        My.Computer.Registry.LocalMachine.CreateSubKey("Software\Microsoft\Windows\CurrentVersion\Uninstall\FlightHelpPanel").SetValue("NoRepair", "1", Microsoft.Win32.RegistryValueKind.DWord)
        My.Computer.Registry.LocalMachine.CreateSubKey("Software\Microsoft\Windows\CurrentVersion\Uninstall\FlightHelpPanel").SetValue("InstallLocation", Путь_установки, Microsoft.Win32.RegistryValueKind.ExpandString)

    End Sub

    ''' <summary>
    ''' Creates a .lnk file through the late-bound WScript.Shell COM object, with the install path
    ''' as its working directory and WindowStyle 1 for a normal window. Any failure is swallowed, so
    ''' that shortcut is simply not created.
    ''' </summary>
    Public Sub Создание_ярлыка(ByVal ShortCutPath As String, ByVal ShortCutName As String, ByVal TargetName As String)

        Try
            Dim WshShell
            Dim oShellLink
            WshShell = CreateObject("WScript.Shell")
            ' Path to the location where to create a shortcut
            oShellLink = WshShell.CreateShortcut(ShortCutPath & "\" & ShortCutName & ".lnk")
            ' Path to the shortcut's target/command to run
            oShellLink.TargetPath = TargetName
            oShellLink.WorkingDirectory = Путь_установки
            oShellLink.WindowStyle = 1
            oShellLink.Save()
        Catch ex As System.Exception
        End Try

    End Sub

    ''' <summary>
    ''' Copies each file collected from the installer's own folder into the install path, keeping
    ''' relative subfolders and overwriting existing files. The progress bar advances one step per
    ''' file.
    ''' </summary>
    Public Sub Копирование_файлов_и_папок()

        Количество_файлов = 0 ' Обнуляем счетчик файлов для массива путей
        Get_Directories(AppDomain.CurrentDomain.BaseDirectory)
        ' The counter is reset just before collecting, so a second run does not keep old entries.
        ' The array is then trimmed to exactly the files found.
        ReDim Preserve Массив_путей(Количество_файлов - 1)
        Прогрессбар.Maximum = Массив_путей.Length
        For Each foundFile As String In Массив_путей
            ' Example of the relative path: with base "C:\Setup\", the file "C:\Setup\Data\a.txt"
            ' becomes "Data\a.txt" and is copied to the install path plus "\Data\a.txt".
            If Not IO.Directory.Exists(Path.GetDirectoryName(Путь_установки & "\" & foundFile.Replace(AppDomain.CurrentDomain.BaseDirectory, ""))) Then
                IO.Directory.CreateDirectory(Path.GetDirectoryName(Путь_установки & "\" & foundFile.Replace(AppDomain.CurrentDomain.BaseDirectory, "")))
            End If
            IO.File.Copy(foundFile, Путь_установки & "\" & foundFile.Replace(AppDomain.CurrentDomain.BaseDirectory, ""), True)
            Прогрессбар.Value += 1
            ' DoEvents lets the progress bar repaint while this loop occupies the UI thread.
            System.Windows.Forms.Application.DoEvents()
        Next
    End Sub

    ''' <summary>
    ''' Walks the tree depth first, collecting each subfolder's files before the files of the
    ''' current folder. The running installer executable is skipped, so it is never copied.
    ''' </summary>
    Private Sub Get_Directories(ByVal _path As String)

        ' Сбор папок
        Dim foundDirectory As String
        For Each foundDirectory In IO.Directory.GetDirectories(_path)
            Get_Directories(foundDirectory)
        Next
        ' Сбор файлов
        Dim foundFile As String
        For Each foundFile In IO.Directory.GetFiles(_path)
            'Если найденный файл равен Assembly.GetExecutingAssembly().Location то пропустить
            ' Assembly.GetExecutingAssembly().Location указывает на полный путь и имя исполнительного файла
            If foundFile <> Reflection.Assembly.GetExecutingAssembly().Location Then
                Массив_путей(Количество_файлов) = foundFile
                Количество_файлов += 1
            End If
        Next

    End Sub

    Private Sub cmdCancel(sender As Object, e As RoutedEventArgs)
        Me.Close()
    End Sub

    ''' <summary>
    ''' Draws random bytes from the cryptographic generator and redraws any value from 252 to 255.
    ''' The accepted values 0 to 251 then split evenly into the nine remainders of Mod 9, 28 each,
    ''' and one digit is returned as text.
    ''' </summary>
    Private Function Случайное_число_от_0_до_9() As String
        Dim Байт(0) As Byte
        Using Генератор As New System.Security.Cryptography.RNGCryptoServiceProvider()
            Do
                Генератор.GetBytes(Байт)
            Loop While Байт(0) >= 252
        End Using
        Return CStr(Байт(0) Mod 9)
    End Function

    ''' <summary>
    ''' Because x is also incremented in the body, it takes the values 0, 2, … 16, which is nine
    ''' passes. The key is "SM" plus nine digits, 11 characters in all, the length Тип_ключа
    ''' accepts.
    ''' </summary>
    Private Function SMkey() As String
        Dim Key As String = "SM"
        For x As Integer = 0 To 16
            Key &= Случайное_число_от_0_до_9()
            x += 1
        Next
        Return Key
    End Function

    ''' <summary>
    ''' Writes 2007 generated keys, one per line, to simmarketworkkeys.csv in the current directory,
    ''' replacing any existing file.
    ''' </summary>
    Public Sub Создание_файла_ключей_SM()

        Dim strm As New StreamWriter("simmarketworkkeys.csv", False)
        For y As Integer = 1 To 2007
            strm.WriteLine(SMkey())
        Next
        strm.Close()

    End Sub

End Class
