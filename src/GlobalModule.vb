' Holds process-wide state and path helpers in a VB module. The shared constructor calls
' InitConfig, which reads the basic JSON config and from it derives serverRoot, the config and
' stamp paths, the loaded settings and the database connection strings. Most directory helpers try
' a folder under serverRoot or arbeitsverz first and otherwise fall back to getWorkingEnvironment,
' which drops the trailing backslash or, in a Debug output folder, climbs three levels.
' GetSettingValuebyName reads the SQLite Settings table through DBConStr, and ChangePSVersion,
' ExportSettings and ExportReg use it to write JSON files, so InitConfig must have set DBConStr
' first. GetRoot clears and reassigns serverRoot, so calling it changes what every
' serverRoot-based helper returns.
Imports System.Drawing
Imports System.IO
Imports System.Management
Imports System.Windows.Forms
Imports Newtonsoft.Json
Imports System.Data.SQLite
Imports PostStream_Core_API.Helfer
Imports PostStream_Core_API.JsonFunctions
Imports PostStream_Core_API.JsonFunctions.[Module]
Imports PostStream_Core_API.JsonFunctions.Models
Imports PostStream_Core_API.Models
Imports PostStream_Core_API.Repositories

Public Module GlobalModule

    ''' <summary>
    ''' Used for parsing the basic config File
    ''' </summary>
    Private _basicConfigJson As JsonFunctions.Models.BasicConfig

    ''' <summary>
    ''' Backing field for SettingsJson, filled by InitConfig through ModJsonFunctions.ReadSettings;
    ''' globalPath, GetArchivDirectory and SearchDocInArchiv dereference its ArchivSet or
    ''' AccountSet, so they need InitConfig to have taken its full branch first.
    ''' </summary>
    Private _settingsJson As JsonFunctions.Models.Settings

    Private _settingsUser As JsonFunctions.Models.UserSettings

    Private sc As New Licensing.Scanner

    Private _curUser As User

    Private _origCurUser As User

    ''' <summary>
    ''' regKey-Variable fuer globale Nutzung
    ''' </summary>
    Public Property regKey() As String

    ''' <summary>
    ''' Oneinstance-Variable fuer den globalen Nutzung
    ''' </summary>
    Public Property oneInstancRun() As Boolean

    Public Property pflichtDatumReady() As String

    Public Property pflichtDatum() As String

    Public Property kategorieReady() As String

    ''' <summary>
    ''' Ten slots, indices 0 to 9, because the VB array bound names the highest index, not the
    ''' count.
    ''' </summary>
    Public Property kategorieArray As String() = New String(9) {}

    Public Property kategorie() As String

    ''' <summary>
    ''' Connectionstring für Zugriff auf die SQLLite-MainDatenbank
    ''' </summary>
    Public Property DBConStr() As String

    ''' <summary>
    ''' Connectionstring für Zugriff auf die SQLLite-StampDatenbank
    ''' </summary>
    Public Property DBConStr_stamps() As String

    ''' <summary>
    ''' Connectionstring für Zugriff auf die SQLLite-Dokumenten-Datenbank
    ''' </summary>
    Public Property DBConStr_documents() As String

    ''' <summary>
    ''' Connectionstring für Zugriff auf die SQLLite-Metadaten-Datenbank
    ''' </summary>
    Public Property DBConStr_metadaten() As String

    ''' <summary>
    ''' Connectionstring für Zugriff auf die Interfaces-Datenbank
    ''' </summary>
    Public Property DBConStr_interfaces() As String

    ''' <summary>
    ''' Connectionstring für Zugriff auf die Metadaten-Konfigurationsliste in der Gelernt-Datenbank
    ''' </summary>
    Public Property DBConStr_gelernt() As String

    ''' <summary>
    ''' Connectionstring für Zugriff auf die Metadaten-Dokumenten-Datenbank in der Gelernt-Datenbank
    ''' </summary>
    Public Property DBConStr_gelernt2() As String

    ''' <summary>
    ''' Arbeitsverzeichnis der Anwendung
    ''' </summary>
    Public Property arbeitsverz As String = AppDomain.CurrentDomain.BaseDirectory

    ''' <summary>
    ''' Pfad-Variable für Basic.Config
    ''' </summary>
    Public Property pathBasicConfig As String = System.IO.Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "basicConfig.json")

    ''' <summary>
    ''' Pfad-Variable für Basic.Config
    ''' </summary>
    Public Property alternatPathBasicConfig As String = System.IO.Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.ProgramFilesX86), SW_Info.SoftwareClientPath + "\basicConfig.json")

    ''' <summary>
    ''' Pfad-Variable für Settings.Json
    ''' </summary>
    Public Property pathSettingsJson As String = ""

    ''' <summary>
    ''' Pfad-Variable für UserSettings.json
    ''' </summary>
    Public Property pahtUserSettingsJson() As String = ""

    ''' <summary>
    ''' Pfad-Variable ("archivbereich") aus SettingsTabelle, enthält globalPath
    ''' </summary>
    Public Property globalPath As String = String.Empty

    ''' <summary>
    ''' Pfad-Variable für RegKey.json
    ''' </summary>
    Public Property pathRegKeyJson As String = ""

    Public Property anzahlFehler() As Integer

    Public Property filename() As String

    Public Property origPdfFilename() As String

    ''' <summary>
    ''' Bestimmt ob das Stempeln abgebrochen werden soll
    ''' </summary>
    Public Property stempelAbbrechen As Boolean = False

    Public Property path_DB() As String

    Public Property DBready() As Boolean = False

    ''' <summary>
    ''' Postsream RootDir
    ''' </summary>
    Public Property serverRoot() As String

    Public Property servername As String

    Public Property AbbruchPdfConverter() As Boolean

    Public Property stempelModusActiv As Boolean = False

    Public Property annotModusActiv As Boolean = False

    Public Property annotFormActivate As Boolean = False

    Public Property annot_titel() As String

    Public Property annot_text() As String

    Public Property annot_date() As Boolean

    Public Property annot_open() As Boolean

    Public Property annotCurPos() As Point

    Public Property erzwinge_PostfachRefresh As Boolean = False

    Public Property erzwinge_PostfachSelectionChange As Boolean = False

    Public Property signature() As Bitmap

    Public Property screenLocation_FiBuInterface() As Point

    Public Property archivedDocName As String = String.Empty

    Public Property ObjectExcelObjects() As List(Of ExcelObject)

    Public Property ObjectPresenter() As Boolean = False
    Public Property curMuster_id() As Integer = 0

    Public Property volltextWarteschlangenCounter() As Integer = 0
    Public Property volltextBearbeitetCounter() As Integer = 0

    Public Property OCRLock() As Object = New Object()
    Public Property OCRToolProcesses As New List(Of Process)

    Public Property rbn_FibuInterface() As String = "0"
    Public Property UseSettingsMSSQL() As Boolean

    Public Property stopAutoImportDelayCounter() As Integer = 0

    Public Property tempErrorString() As String

    Public Property tempErrorString2() As String

    Public Property DB_ConStr() As String

    Public Property DB_ConStr_Dokuments() As String

    ''' <summary>
    ''' Stays Nothing until InitConfig's full branch sets it to serverRoot\Assemblies\Stamps.
    ''' </summary>
    Public Property StampImgDir As String = Nothing

    Public Property ScannerImportLeerseiten As Boolean = False
    Public Property ScannerImportPosteingansStempel As Boolean = False

    ''' <summary>
    ''' Assigned by InitConfig; GetRoot reads Exists and PsRoot from it and SearchDocInHistorie
    ''' reads PsVersion, so those read whatever config was loaded last.
    ''' </summary>
    Public Property BasicConfigJson As JsonFunctions.Models.BasicConfig
        Get
            Return _basicConfigJson
        End Get
        Set(value As JsonFunctions.Models.BasicConfig)
            _basicConfigJson = value
        End Set
    End Property

    ''' <summary>
    ''' Lines of the legacy plain-text basic.config, cleared and refilled on each GetRoot call that
    ''' finds the file; only index 10 is ever read.
    ''' </summary>
    Private ReadOnly basicConfigZeilen As New List(Of String)

    Private _TextBoxSource As String
    Private _TextBoxSource_EO As String
    Private _TextBoxTemp As String
    Public Property TextBoxFile As String = "*_"
    Private _quickShowImage As Image

    ''' <summary>
    ''' Supplies the stamps database file name used for DBConStr_stamps in InitConfig.
    ''' </summary>
    Private projektKonstanten As New ProjektKonstanten
    ''' <summary>
    ''' Shared existence checker for the directory and file helpers; the Install_Service and
    ''' Uninstall_Service methods declare their own local instance instead.
    ''' </summary>
    Private filemanager As New Filemanager

    Private _Standardbuchung_Datev As Integer

    ''' <summary>
    ''' Both start at 0, a value outside the DPI enum, until the quality setter runs at least once;
    ''' that setter is the only place the DPI field changes.
    ''' </summary>
    Private _iOCRTool_PDFXEdit_Quality As Integer = 0
    Private _iOCRTool_PDFXEdit_DPI As Integer = 0

    Private _PathForExcelListen As String


    ''' <summary>
    ''' A module's Sub New is a shared constructor, so it runs once, before the first access to any
    ''' member, and that first access anywhere loads the config from the default path.
    ''' </summary>
    Sub New()
        InitConfig()
    End Sub

    Public Property TextBoxSource As String
        Get
            Return _TextBoxSource
        End Get
        Set(value As String)
            _TextBoxSource = value
        End Set
    End Property

    Public Property TextBoxSource_EO As String
        Get
            Return _TextBoxSource_EO
        End Get
        Set(value As String)
            _TextBoxSource_EO = value
        End Set
    End Property

    Public Property TextBoxTemp As String
        Get
            Return _TextBoxTemp
        End Get
        Set(value As String)
            _TextBoxTemp = value
        End Set
    End Property

    Public Property quickShowImage As Image
        Get
            Return _quickShowImage
        End Get
        Set(value As Image)
            _quickShowImage = value
        End Set
    End Property

    Public Property Standardbuchung_Datev As Integer
        Get
            Return _Standardbuchung_Datev
        End Get
        Set(value As Integer)
            _Standardbuchung_Datev = value
        End Set
    End Property

    Public Property iOCRTool_PDFXEdit_Quality As Integer
        Get
            Return _iOCRTool_PDFXEdit_Quality
        End Get
        Set(value As Integer)
            ' Quality maps to scan resolution: 0 gives 200, 1 gives 300, 2 gives 400, and any
            ' other value, including negatives such as -1 or larger ones such as 7, gives 600. The
            ' raw quality value is stored unchanged.
            Select Case value
                Case 0
                    iOCRTool_PDFXEdit_DPI = DPI.Niedrig
                Case 1
                    iOCRTool_PDFXEdit_DPI = DPI.Mittel
                Case 2
                    iOCRTool_PDFXEdit_DPI = DPI.Hoch
                Case Else
                    iOCRTool_PDFXEdit_DPI = DPI.Sehr_hoch
            End Select
            _iOCRTool_PDFXEdit_Quality = value
        End Set
    End Property

    Public Property iOCRTool_PDFXEdit_DPI As Integer
        Get
            Return _iOCRTool_PDFXEdit_DPI
        End Get
        Private Set(value As Integer)
            _iOCRTool_PDFXEdit_DPI = value
        End Set
    End Property

    Public Property sPathForExcelListen As String
        Get
            ' Lazy default: the first read with no value set caches serverRoot\Excel, so a later
            ' change to serverRoot does not move an already computed path.
            If String.IsNullOrEmpty(_PathForExcelListen) Then
                _PathForExcelListen = Path.Combine(serverRoot, "Excel")
            End If
            Return _PathForExcelListen
        End Get
        Set(value As String)
            _PathForExcelListen = value
        End Set
    End Property

    Public Property SettingsJson As JsonFunctions.Models.Settings
        Get
            Return _settingsJson
        End Get
        Set(value As JsonFunctions.Models.Settings)
            _settingsJson = value
        End Set
    End Property

    Public Property SettingsUser As JsonFunctions.Models.UserSettings
        Get
            Return _settingsUser
        End Get
        Set(value As JsonFunctions.Models.UserSettings)
            _settingsUser = value
        End Set
    End Property

    Public Property CurUser As User
        Get
            Return _curUser
        End Get
        Set(value As User)
            _curUser = value
        End Set
    End Property

    Public Property OrigCurUser As User
        Get
            Return _origCurUser
        End Get
        Set(value As User)
            _origCurUser = value
        End Set
    End Property


    ''' <summary>
    ''' Einen Pfad zum basicConfig.json angeben, um einen anderen als den Standardpfad zum Einlesen zu verwenden
    ''' </summary>
    ''' <param name="pathBasicConf"></param>
    Public Sub InitConfig(Optional pathBasicConf As String = "")
        ' The Exists flag on the result decides between loading everything from it and the
        ' recovery branch further down.
        BasicConfigJson = ModJsonFunctions.ReadBasicConfig(pathBasicConf)

        If BasicConfigJson.Exists Then

            ' A caller-supplied path only refreshes serverRoot and returns, leaving the SQL server
            ' info, settings, paths and connection strings as they were before.
            If pathBasicConf IsNot String.Empty Then
                serverRoot = BasicConfigJson.PsRoot
                Return
            End If


            ' GetDBConStr reads SW_Info.InstanceName, so these assignments must come before the
            ' connection-string lines below.
            SW_Info.SQLServerName = BasicConfigJson.ServerIP
            SW_Info.InstanceName = BasicConfigJson.DbInstanceName
            serverRoot = BasicConfigJson.PsRoot
            Dim configDir = Path.Combine(serverRoot, "config")
            ' Makes sure the config folder exists before the settings and regkey paths below point
            ' into it.
            If Not Directory.Exists(configDir) Then Directory.CreateDirectory(Path.Combine(serverRoot, "config"))

            StampImgDir = Path.Combine(serverRoot, "Assemblies\Stamps")

            pathSettingsJson = Path.Combine(serverRoot, "config\settings.json")
            pathRegKeyJson = Path.Combine(serverRoot, "config\regkey.json")

            ' Holds the config directory itself rather than a file name, unlike pathSettingsJson
            ' and pathRegKeyJson.
            pahtUserSettingsJson = Path.Combine(serverRoot, "config")

            SettingsJson = ModJsonFunctions.ReadSettings

            ' Depends on SettingsJson having been loaded on the line above.
            globalPath = SettingsJson.AccountSet.Tbx_admin_globalPath
            DBConStr = "URI=file://" & Replace(BasicConfigJson.DbPathSQLite, "\", "/")

            ' GetDBConStr places servername in every SQL Server string, so it has to be set before
            ' the four calls that follow.
            servername = BasicConfigJson.ServerIP

            ' DB_ConStr_Dokuments is kept equal to DBConStr_documents, so code using either name
            ' gets the same connection string.
            DBConStr_documents = GetDBConStr(SW_Info.database)
            DB_ConStr_Dokuments = DBConStr_documents
            ' ConnectionString Verbindungsdaten für Datenbankzugriff

            DBConStr_metadaten = GetDBConStr(SW_Info.database_Metadaten)

            DBConStr_gelernt2 = GetDBConStr(SW_Info.database_Gelernt)

            DBConStr_interfaces = GetDBConStr(SW_Info.database_Interfaces)

            ' The stamps database is a SQLite file under serverRoot\Database, addressed with the
            ' same URI form as DBConStr.
            DBConStr_stamps = "URI=file://" & Replace(Path.Combine(serverRoot, "Database", projektKonstanten.DB_Name_Stamps), "\", "/")
        Else

            ' Recovery path: GetRoot clears serverRoot and, because BasicConfigJson.Exists is
            ' False here, can only fill it from the legacy basic.config; with neither source
            ' exeDir is empty, and Path.Combine then yields the bare relative name
            ' basicConfig.json, checked against the current directory.
            Dim exeDir = GetRoot()

            If System.IO.File.Exists(System.IO.Path.Combine(exeDir, "basicConfig.json")) Then
                ' File.Copy without the overwrite flag throws an IOException if a file already
                ' sits at pathBasicConfig. After a successful copy, InitConfig runs again with the
                ' default argument.
                System.IO.File.Copy(System.IO.Path.Combine(exeDir, "basicConfig.json"), pathBasicConfig)

                If System.IO.File.Exists(pathBasicConfig) Then
                    InitConfig()
                End If
            End If
        End If
    End Sub


    ''' <summary>
    ''' Liefert den Pfad zum User-Manual-Ordner
    ''' </summary>
    ''' <returns></returns>
    Public Function GetManualDirectory() As String
        Dim tmpStr As String

        tmpStr = serverRoot & "\Manual"
        ' Falls back to the manual folder under the working environment; that fallback is returned
        ' without checking that it exists.
        If Not filemanager.ExistDirectory(tmpStr) Then tmpStr = getWorkingEnvironment() & "\Manual\PostStreamServer\Manual"

        Return tmpStr
    End Function

    ''' <summary>
    ''' Liefert den Pfad zum Vorlagen-Musterscan-Ordner
    ''' </summary>
    ''' <returns></returns>
    Public Function GetMusterScanDirectory() As String
        Dim tmpStr As String

        ' The serverRoot folder wins when it exists; otherwise the working-environment folder is
        ' returned unchecked, the same pattern as the other directory helpers here.
        tmpStr = serverRoot & "\Stapelverarbeitung\MusterScan"
        If Not filemanager.ExistDirectory(tmpStr) Then tmpStr = getWorkingEnvironment() & "\Stapelverarbeitung\MusterScan"

        Return tmpStr
    End Function

    ''' <summary>
    ''' Liefert den Pfad zum ErrorFiles-Ordner
    ''' </summary>
    ''' <returns></returns>
    Public Function GetErrorFilesDirectory() As String
        Dim tmpStr As String

        tmpStr = serverRoot & "\Stapelverarbeitung\ErrorFiles"
        If Not filemanager.ExistDirectory(tmpStr) Then tmpStr = getWorkingEnvironment() & "\Stapelverarbeitung\ErrorFiles"

        Return tmpStr
    End Function

    Public Function GetArchivDirectory(Optional ByVal iDocID As Integer = -1) As String
        Dim tmpStr As String = String.Empty

        ' Returns the configured archive path only when that folder exists, and String.Empty
        ' otherwise, so callers can test for an empty result instead of catching IO errors.
        tmpStr = SettingsJson.ArchivSet.ArchivPfad

        If Not filemanager.ExistDirectory(tmpStr) Then tmpStr = String.Empty

        Return tmpStr
    End Function

    ''' <summary>
    ''' Liefert den Pfad zum PostSreamClientExe-Ordner
    ''' </summary>
    ''' <returns></returns>
    Public Function GetPostSreamClientExe() As String
        Dim tmpStr As String

        ' arbeitsverz is the application base directory with its trailing backslash, so plain
        ' concatenation yields a valid file path.
        tmpStr = arbeitsverz & "PostStreamAppClient.exe"
        If Not filemanager.ExistFile(tmpStr) Then tmpStr = getWorkingEnvironment() & "\PostStreamAppClient.exe"

        Return tmpStr
    End Function

    ''' <summary>
    ''' Liefert den Pfad zum PostSreamClientExe-Ordner
    ''' </summary>
    ''' <returns></returns>
    Public Function GetPostSreamClientRoot() As String
        Dim tmpStr As String

        tmpStr = arbeitsverz
        ' In a release layout the fallback names the same folder, since getWorkingEnvironment only
        ' strips the trailing backslash that is appended again here.
        If Not filemanager.ExistDirectory(tmpStr) Then tmpStr = getWorkingEnvironment() & "\"

        Return tmpStr
    End Function

    ''' <summary>
    ''' Liefert den Pfad zum Stapelverarbeitungs-Ordner ohne schließenden Backslash
    ''' </summary>
    ''' <returns></returns>
    Public Function StabelverarbeitungDirectory() As String
        Dim tmpStr As String

        tmpStr = serverRoot & "\Stapelverarbeitung"
        If Not filemanager.ExistDirectory(tmpStr) Then tmpStr = getWorkingEnvironment() & "\Stapelverarbeitung"

        Return tmpStr
    End Function

    ''' <summary>
    ''' Liefert den Pfad zum Assembliesverzeichnis ohne schließenden Backslash
    ''' </summary>
    ''' <returns></returns>
    Public Function GetClientAssemblyDirectory() As String
        Dim tmpStr As String

        tmpStr = Path.Combine(arbeitsverz, "Assemblies")
        If Not filemanager.ExistDirectory(tmpStr) Then tmpStr = Path.Combine(getWorkingEnvironment, "Assemblies")

        Return tmpStr
    End Function

    ''' <summary>
    ''' Liefert den Pfad zum Outlook AddIn Verzeichnis ohne schließenden Backslash
    ''' </summary>
    ''' <returns></returns>
    Public Function GetClientOutlookDirectory() As String
        Dim tmpStr As String

        tmpStr = Path.Combine(arbeitsverz, "Modul MSOutlook\AddIn")
        If Not filemanager.ExistDirectory(tmpStr) Then tmpStr = Path.Combine(getWorkingEnvironment, "Modul MSOutlook\AddIn")

        Return tmpStr
    End Function

    ''' <summary>
    ''' Liefert den Pfad zum Anydesk Verzeichnis ohne schließenden Backslash
    ''' </summary>
    ''' <returns></returns>
    Public Function GetClientAnyDeskDirectory() As String
        Dim tmpStr As String

        tmpStr = Path.Combine(arbeitsverz, "AnyDesk")
        If Not filemanager.ExistDirectory(tmpStr) Then tmpStr = Path.Combine(getWorkingEnvironment, "AnyDesk")

        Return tmpStr
    End Function

    ''' <summary>
    ''' Liefert den Pfad zum temporären Verzeichnis ohne schließenden Backslash und legt es bei Bedarf an
    ''' </summary>
    ''' <returns></returns>
    Public Function GetClientTempDirectory() As String
        Dim tmpStr As String

        ' Placed under the current user's temp folder and created on demand, so callers can write
        ' into it right away.
        tmpStr = Path.Combine(Path.GetTempPath(), "PostStreamTemp")
        If Not filemanager.ExistDirectory(tmpStr) Then Directory.CreateDirectory(tmpStr)

        Return tmpStr
    End Function

    ''' <summary>
    ''' Gibt allgemeinen ConnectionString zur Datenbank zurück
    ''' </summary>
    ''' <returns></returns>
    Public Function GetDBConStr(database As String) As String
        Dim retStr As String
        ' For example, servername srv, instance INST and database Docs give "
        ' Server=srv\INST;Database=Docs;" followed by the login and password from SW_Info.
        ' servername stays empty until InitConfig assigns it.
        retStr = " Server=" & servername & "\" & SW_Info.InstanceName & ";Database=" & database & ";User=" & SW_Info.sqlServerLogin & ";Pwd=" & SW_Info.password

        Return retStr
    End Function

    ''' <summary>
    ''' Liefert das Verzeichnis der ausführbaren Datei ohne schließenden Backslash
    ''' </summary>
    ''' <returns></returns>
    Public Function getWorkingEnvironment() As String
        Dim tmpStr As String

        ' Or evaluates both tests. A base directory such as C:\Src\App\bin\Debug\ ends in Debug\,
        ' so three levels up resolves to C:\Src; a deployed base such as C:\Apps\Client\ only
        ' loses its trailing backslash and becomes C:\Apps\Client.
        If (arbeitsverz.Substring(arbeitsverz.Length - 5) = "Debug") Or (arbeitsverz.Substring(arbeitsverz.Length - 6) = "Debug\") Then
            '' Visual Studio Debug Environment
            tmpStr = System.IO.Path.GetFullPath(arbeitsverz & "\..\..\..")
        Else
            '' real deployment 
            tmpStr = System.IO.Path.GetFullPath(arbeitsverz.Substring(0, arbeitsverz.Length - 1))
        End If

        Return tmpStr
    End Function

    ''' <summary>
    ''' Prüft ob im Serververzeichnis eine Dateiaktualisierung vorliegt
    ''' </summary>
    ''' <param name="startuppath"></param>
    ''' <returns></returns>
    Public Function CheckVersion(ByVal startuppath As String) As Boolean
        Dim erfuelltBedingung As Boolean = False
        Dim updateFile As String
        Dim sourceDir As String = Path.Combine(serverRoot, "Update")
        Dim destDir As String = Path.Combine(startuppath, "Update")

        ' Directory.EnumerateFiles throws DirectoryNotFoundException when serverRoot\Update does
        ' not exist.
        Dim FileGroup As IEnumerable(Of String) = Directory.EnumerateFiles(sourceDir)
        Dim Source As String = ""
        Dim Dest As String = ""
        Dim FehlerBedingung As Boolean = False

        Dim filename As String
        ' Source and Dest are overwritten on each pass, so only the last .msi file returned by the
        ' enumeration, whose order is not sorted, is compared.
        For Each updateFile In FileGroup
            If Not Path.GetExtension(updateFile).ToLower.Equals(".msi") Then Continue For
            filename = Path.GetFileName(updateFile)
            Source = Path.Combine(sourceDir, filename)
            Dest = Path.Combine(destDir, filename)
        Next

        ' With no .msi file in the folder Source is still the empty string, File.Exists returns
        ' False, and the method returns False.
        If IO.File.Exists(Source) Then
            ' File.GetLastWriteTime returns a fixed earliest placeholder time for a missing file,
            ' so an installer with no local copy in startuppath\Update always counts as newer.
            If (File.GetLastWriteTime(Source) > File.GetLastWriteTime(Dest)) Then
                '' if it is newer 
                erfuelltBedingung = True
            Else
                FehlerBedingung = True
                erfuelltBedingung = False
                ''debug file is older!
            End If
        Else
            '' im Update Verzeichnis liegt keine neuere Datei vor!
            FehlerBedingung = True
            erfuelltBedingung = False
        End If

        ' FehlerBedingung is set in exactly the cases where erfuelltBedingung is False, so on
        ' every path the result equals erfuelltBedingung.
        If FehlerBedingung = True Then
            Return erfuelltBedingung
        Else
            erfuelltBedingung = True

            Return erfuelltBedingung
        End If

    End Function

    Public Function DoUpdate() As Boolean
        Dim lret As Boolean = False

        Dim startInfo As ProcessStartInfo = New ProcessStartInfo

        ' Nothing is started when the updater file is absent, and the method then returns False.
        If System.IO.File.Exists(PostStreamPathVariables.updaterfullpath) Then

            startInfo.FileName = PostStreamPathVariables.updaterfullpath


            Dim myProcess As New Process With {
                    .StartInfo = startInfo}

            Try
                ' Process.Start returns True when it launched a new process; an exception while
                ' starting is caught and reported as False.
                lret = myProcess.Start()

            Catch
                Return lret
            End Try

        End If

        Return lret
    End Function

    Public Function GetSettingValuebyName(settingName As String) As String
        Dim settingValue As String = String.Empty

        ' The name is passed as a parameter, so setting names containing quotes do not change the
        ' SQL text.
        Dim sqlCmd As String = "SELECT Value FROM Settings WHERE Name = @Name"

        Dim Connection As New SQLiteConnection(DBConStr)
        Dim command As New SQLiteCommand(sqlCmd, Connection)
        command.Parameters.AddWithValue("@Name", settingName)
        Try
            Connection.Open()

            ' ExecuteScalar returns the first column of the first matching row, or Nothing when no
            ' row matches, and CStr passes Nothing through, so an unknown name yields Nothing
            ' rather than an empty string.
            settingValue = CStr(command.ExecuteScalar())

        Finally
            ' Runs whether the query succeeds or throws; exceptions still propagate to the caller
            ' after the connection is released.
            command.Dispose()
            Connection.Close()
            Connection.Dispose()
        End Try


        Return settingValue
    End Function

    Public Function BooleanToInt(ByVal b As Boolean) As Int32
        If b Then Return 1
        Return 0
    End Function

    Public Function IntToBoolean(ByVal i As Int32) As Boolean
        Dim ergebnis As Boolean = False
        ' Only 0 and 1 are mapped: 1 gives True, while 0 and every other value, such as 2 or -1,
        ' give False.
        If i <= 1 AndAlso i >= 0 Then
            If i = 0 Then
                ergebnis = False
            Else
                ergebnis = True
            End If
        End If
        Return ergebnis
    End Function

    ''' <summary>
    ''' Members carry the resolution in dots per inch directly, which the quality setter stores as
    ''' an Integer.
    ''' </summary>
    Private Enum DPI As Integer
        Niedrig = 200
        Mittel = 300
        Hoch = 400
        Sehr_hoch = 600
    End Enum

    ''' <summary>
    ''' With no explicit values the underlying numbers follow declaration order, none being 0 and
    ''' bezahltAm 7.
    ''' </summary>
    Public Enum ueberpruefungsStatus
        none
        sachlichRichtig
        rechnerichRichtig
        freigabe
        zurKenntnis
        anBuchhaltungUebergeben
        gebuchtAm
        bezahltAm
    End Enum

    ''' <summary>
    ''' Toggles the check in column 0 of each selected row. A row whose column 1 is 0 acts as a
    ''' group head, and its new state is copied to every row in the grid with a non-zero column 1.
    ''' </summary>
    Public Sub DoOrUndoCheck(ByRef dgv As DataGridView)

        ' Count - 1 > 0 requires at least two rows; with fewer, nothing is toggled.
        If dgv.Rows.Count - 1 > 0 Then

            For Each Row As DataGridViewRow In dgv.SelectedRows

                ' Example: a selected head row that is unchecked becomes checked, and every row
                ' with, say, 5 in column 1 is checked too, selected or not. Selected rows are
                ' handled in collection order, so a selected child processed after its head flips
                ' again.
                If CInt(Row.Cells(1).Value) = 0 Then

                    If Not CBool(Row.Cells(0).Value) Then
                        Row.Cells(0).Value = True
                    Else
                        Row.Cells(0).Value = False
                    End If

                    ' Head rows are left alone here because their column 1 is 0; only rows with a
                    ' non-zero column 1 receive the head's state.
                    For Each rows As DataGridViewRow In dgv.Rows
                        If CBool(Row.Cells(0).Value) Then
                            If CInt(rows.Cells(1).Value) <> 0 Then
                                rows.Cells(0).Value = True
                            End If
                        Else
                            If CInt(rows.Cells(1).Value) <> 0 Then
                                rows.Cells(0).Value = False
                            End If
                        End If
                    Next
                Else
                    ' Rows with a non-zero column 1 only flip their own check.
                    If Not CBool(Row.Cells(0).Value) Then
                        Row.Cells(0).Value = True
                    Else
                        Row.Cells(0).Value = False
                    End If
                End If
            Next
        End If
    End Sub

    Public Function GetIpFromSystem() As IP

        Dim ipList As New List(Of IP)
        Dim currentIP As IP = Nothing
        'Ipv4

        ' Alle Netzwerkinterfaces erhalten
        Dim searcher As New ManagementObjectSearcher("SELECT * FROM Win32_NetworkAdapterConfiguration WHERE IPEnabled = True")
        ' Only adapters that WMI reports as IP-enabled are returned.
        Dim colItems As ManagementObjectCollection = searcher.Get()
        Dim currentSubnetMaske As String = String.Empty

        ' Every branch ends in Exit For, so only the first adapter WMI returns is used; with no
        ' enabled adapter the loop never runs and the method returns Nothing.
        For Each objItem As ManagementObject In colItems

            currentIP = New IP

            Dim ipArray As String() = CType(objItem.GetPropertyValue("IPAddress"), String())

            'IPv6
            If ipArray.Length = 2 Then
                ' With exactly two addresses the first is taken as IPv4 and the second as IPv6.
                currentIP.IpV4 = ipArray(0)
                currentIP.IpV6 = ipArray(1)
                Exit For
            ElseIf ipArray.Length = 0 Then
                'IPv4
                currentIP.IpV4 = "127.0.0.1"
                Exit For
            Else
                currentIP.IpV4 = ipArray(0)
                Exit For
            End If
        Next
        Return currentIP
    End Function


    ''' <summary>
    ''' Legt die updatete Server Basic.Config an und übergibt alle Daten des aktuellen Basic.config und Registry an die Server Basic.config
    ''' </summary>
    ''' 
    Public Function ChangePSVersion() As Boolean
        Dim success As Boolean = False

        ' True: config angelegen, false: client
        Dim basicConfigWritten = False
        Dim settingsExported = False
        Dim regKeyExported = False
        ' Share looked up on this machine to form the UNC root of the new config; if it is not
        ' found, freigabe is empty and the SQLite path becomes the bare relative
        ' \Database\settings.s3db.
        Dim PSServerName = "PostStreamServer"
        Dim pfadForSqlLiteDB = "\Database\settings.s3db"
        Dim freigabe As String = GetFreigabeUNC(PSServerName)
        ' Fixed server folder under the 32-bit Program Files directory, the copy target for the
        ' old basicConfig.json below.
        Dim pfadToServerConfig = Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.ProgramFilesX86).ToString, "CyveZo\PostStream Server")

        'Basic Config daten aus Registry lesen und an neue version übergeben 
        basicConfigWritten = ModJsonFunctions.WriteBasicConfig(New JsonFunctions.Models.BasicConfig With {
                                                   .DbPathSQLite = freigabe & pfadForSqlLiteDB,
                                                   .PsRoot = freigabe,
                                                    .ServerIP = GetIpFromSystem.IpV4,
                                                   .DbServerPort = "1433",
                                                   .Branding = "",
                                                   .Cloud = "",
                                                   .DbInstanceName = "POSTSTREAM"
                                             }, Nothing, "", "") 'neue serverconfig mit pfaden neu anlegen
        'check ob alte basicconfig im C laufwerk existiert
        Try
            ' Runs after the new config has already been written. File.Copy does not overwrite, so
            ' an existing basicConfig.json in the server folder raises an exception, and the
            ' method returns False before either export runs.
            If File.Exists(pathBasicConfig) Then
                File.Copy(pathBasicConfig, Path.Combine(pfadToServerConfig, "basicConfig.json"))
            End If
        Catch ex As Exception
            Return False
        End Try

        If basicConfigWritten = True Then
            ' Reloads the config so DBConStr points at the newly written SQLite path before both
            ' exports read the Settings table through it.
            InitConfig()

            settingsExported = ExportSettings()

            regKeyExported = ExportReg()

        Else
            Return False
        End If

        ' Success requires both exports; a failed settings or regkey export makes the whole result
        ' False.
        If settingsExported AndAlso regKeyExported = True Then
            success = True
        Else
            success = False
        End If

        Return success
    End Function

    ''' <summary>
    ''' Reads each stored setting with GetSettingValuebyName and maps it onto the Settings JSON
    ''' model in one expression, so any failed read aborts the export with an exception rather than
    ''' returning False.
    ''' </summary>
    Public Function ExportSettings() As Boolean
        ' A leading # on the archive copy paths marks a disabled copy: the checkbox is the
        ' negation of StartsWith("#") and every # is removed from the path, so #\\srv\copy gives
        ' False and \\srv\copy. A flag is True only when the stored text is exactly True. The
        ' StartsWith calls need those keys to exist, since a missing key reads as Nothing.
        Return ModJsonFunctions.WriteSettingsJson(New JsonFunctions.Models.Settings With {
            .ArchivSet = New JsonFunctions.Models.ArchivSettings With {
                .ArchivPfad = GetSettingValuebyName("tbx_ArchivPfad"),
                .CbxArchivierungsKopie1 = Not GetSettingValuebyName("tbx_ArchivierungsKopie1").StartsWith("#"),
                .TbxArchivierungsKopie1 = If(GetSettingValuebyName("tbx_ArchivierungsKopie1").StartsWith("#"), GetSettingValuebyName("tbx_ArchivierungsKopie1").Replace("#", ""), GetSettingValuebyName("tbx_ArchivierungsKopie1")),
                .TbxArchivierungsKopie1_kurz = Repositories.SettingRepository.GetSettingBeschreibungbyName("tbx_ArchivierungsKopie1"),
                .CbxArchivierungsKopie2 = Not GetSettingValuebyName("tbx_ArchivierungsKopie2").StartsWith("#"),
                .TbxArchivierungsKopie2 = If(GetSettingValuebyName("tbx_ArchivierungsKopie2").StartsWith("#"), GetSettingValuebyName("tbx_ArchivierungsKopie2").Replace("#", ""), GetSettingValuebyName("tbx_ArchivierungsKopie2")),
                .TbxArchivierungsKopie2_kurz = Repositories.SettingRepository.GetSettingBeschreibungbyName("tbx_ArchivierungsKopie2"),
                .TbxArchivSecondary = GetSettingValuebyName("tbx_ArchivSecondary"),
                .CkbArchivSecondary = GetSettingValuebyName("ckb_ArchivSecondary") = "True",
                .CkbArchivSecondaryAddArchiv = GetSettingValuebyName("ckb_ArchivSecondary_AddArchiv") = "True",
                .CkbCopyCustomArchiveToArchive = GetSettingValuebyName("CopyCustomDocToArchive") = "True",
                .CkbKlassifizierung = GetSettingValuebyName("ckb_Klassifizierung") = "True",
                .CkbRevilockEnable = GetSettingValuebyName("ckb_RevilockEnable") = "True",
                .CkbUserTrash = GetSettingValuebyName("ckb_UserTrash") = "True",
                .TbxTrashFolder = GetSettingValuebyName("tbx_TrashFolder")
            },
            .InterfaceSet = New JsonFunctions.Models.InterfacesSettings With {
                .CkbDatevIFDirektArchiv = GetSettingValuebyName("ckb_DatevIF_DirektArchiv") = "True",
                .CkbDatevIFDuevos = GetSettingValuebyName("ckb_DatevIF_Duevos") = "True",
                .CkbDatevIFSWG = GetSettingValuebyName("ckb_DatevIF_SWG") = "True",
                .CkbSFrim = GetSettingValuebyName("ckb_SFrim") = "True",
                .DatevStandardbuchung = CInt(GetSettingValuebyName("Datev_Standardbuchung")),
                .RbnFibuInterface = GetSettingValuebyName("rbn_FibuInterface"),
                .TbxBerater = GetSettingValuebyName("tbx_Berater"),
                .TbxDatev = GetSettingValuebyName("tbx_datev"),
                .TbxKontorahmen1 = GetSettingValuebyName("tbx_Kontorahmen1"),
                .TbxKontorahmen2 = GetSettingValuebyName("tbx_Kontorahmen2")
            },
            .ExpertSet = New JsonFunctions.Models.ExpertenSettings With {
                .CboBelegnummerVorDatum = GetSettingValuebyName("cbo_BelegnummerVorDatum") = "True",
                .CBOCRToolQuality = CInt(GetSettingValuebyName("OCRTool_Quality")),
                .CbxAktiviereMandanten = GetSettingValuebyName("cbx_aktiviereMandanten") = "True",
                .CbxFristDurchVSWExtended = GetSettingValuebyName("UseFristenVSWExtended") = "True",
                .CbxLoadDocsOnShown = GetSettingValuebyName("cbx_loadDocsOnShown") = "True",
                .CbxOCRTool32bit = GetSettingValuebyName("UseOCRTool32Bit") = "True",
                .CbxUseVerschlagwortungExtended = GetSettingValuebyName("UseVerschlagWortungExtended") = "True",
                .CbxUseVerschlagwortungOld = GetSettingValuebyName("UseVerschlagWortungOld") = "True",
                .ChbxBenutzeDatumBeiVerschl = GetSettingValuebyName("chbx_benutzeDatumBeiVerschl") = "True",
                .ChbxZahlungsbedingungen = GetSettingValuebyName("chbx_zahlungsbedingungen") = "True",
                .ChkAutoDeskew = GetSettingValuebyName("AutoDeskewFromScanner") = "True",
                .ChkOcrtools = GetSettingValuebyName("UseOCRTool32Bit") = "True",
                .CkbPostfachColumnsExtended = GetSettingValuebyName("UsePostfachColumnsExtended") = "True",
                .Ckb_Volltextoptimierung = GetSettingValuebyName("ckb_Volltextoptimierung") = "True",
                .McbxDubletten = GetSettingValuebyName("mcbx_Dubletten") = "True"
            }
            }, "")
    End Function

    ''' <summary>
    ''' Writes a one-entry key file pairing this machine's hardware fingerprint with the stored
    ''' RegistrierungsKey setting; the result is whatever WriteJsonRegKey reports.
    ''' </summary>
    Public Function ExportReg() As Boolean
        Dim scanner As New Licensing.Scanner
        Dim clientFingerprint As String = scanner.GetHardwareFingerprint()

        Return ModJsonFunctions.WriteJsonRegKey(New JsonFunctions.Models.RegKeys With {
            .k = New System.Collections.Generic.List(Of JsonFunctions.Models.Key) From {
               New JsonFunctions.Models.Key With {
            .Fingerprint = clientFingerprint,
            .RegKey = GetSettingValuebyName("RegistrierungsKey")
               }
                     }
                                                })

    End Function

    ''' <summary>
    ''' Freigabe in Verbindung mit hostname Rückgabe wird im client gebraucht um auf die daten des Servers zugreifen zu können
    ''' </summary>
    ''' <param name="ShareName"></param>
    ''' <returns></returns>
    Public Function GetFreigabeUNC(ShareName As String) As String
        ' Enumerates the machine's file shares through WMI Win32_Share.
        Dim searcher = New ManagementObjectSearcher("SELECT * FROM Win32_Share")
        Dim UNCPath As String = String.Empty

        Try
            For Each Share As ManagementObject In searcher.Get()
                ' When the name matches, the UNC path is built from the server part of the share's
                ' management path, for example host SRV and share Data give \\SRV\Data; without a
                ' match the result stays empty.
                If Share.Properties("Name").Value.ToString = ShareName Then
                    UNCPath = "\\" & Share.Path.Server.ToString() & "\" & ShareName
                End If
            Next

            Return UNCPath
        Catch ex As Exception
            ' Any WMI error is shown in a message box and the path built so far, usually empty, is
            ' still returned.
            MessageBox.Show(ex.ToString)
            Return UNCPath
        Finally
            ' Runs on every path, including the early returns above.
            searcher.Dispose()
        End Try
    End Function


    Public Function Get_DBPfad() As String
        ' Returns the SQL Server connection string of the documents database, not a file path; it
        ' matches DBConStr_documents as long as servername has not changed since InitConfig.
        Return GetDBConStr(SW_Info.database)
    End Function


    Public Function Get_MusterScan_OCRFile1() As String
        Dim tmpStr As String


        ' Relies on arbeitsverz ending with a backslash; the fallback adds its own separator
        ' because getWorkingEnvironment returns none.
        tmpStr = arbeitsverz & "Stapelverarbeitung\MusterScan\ImagePart1.jpg"
        If Not filemanager.ExistFile(tmpStr) Then tmpStr = getWorkingEnvironment() & "\Stapelverarbeitung\MusterScan\ImagePart1.jpg"

        Return tmpStr
    End Function

    Public Function Get_MusterScan_OCRFile2() As String
        Dim tmpStr As String


        tmpStr = arbeitsverz & "Stapelverarbeitung\MusterScan\ImagePart2.jpg"
        If Not filemanager.ExistFile(tmpStr) Then tmpStr = getWorkingEnvironment() & "\Stapelverarbeitung\MusterScan\ImagePart2.jpg"

        Return tmpStr
    End Function

    Public Function Get_Root() As String
        Dim tmpStr As String

        ' Picks the executable folder when it contains Stapelverarbeitung, otherwise the working
        ' environment, and returns it without a trailing backslash, so C:\App\ becomes C:\App.
        tmpStr = arbeitsverz
        ' Both folders get a closing backslash here, which the next line cuts off.
        If Not filemanager.ExistDirectory(tmpStr & "Stapelverarbeitung") Then tmpStr = getWorkingEnvironment() & "\"

        tmpStr = tmpStr.Substring(0, tmpStr.Length - 1)

        Return tmpStr
    End Function


    Public Function Get_Stapelverarbeitung() As String
        Dim tmpStr As String


        tmpStr = arbeitsverz & "Stapelverarbeitung"
        ' Same pattern as Get_KopiererIN below: the folder next to the executable wins, the
        ' working-environment folder is returned unchecked.
        If Not filemanager.ExistDirectory(tmpStr) Then tmpStr = getWorkingEnvironment() & "\Stapelverarbeitung"

        Return tmpStr
    End Function

    Public Function Get_KopiererIN() As String
        Dim tmpStr As String

        tmpStr = arbeitsverz & "Stapelverarbeitung\KopiererIN"
        If Not filemanager.ExistDirectory(tmpStr) Then tmpStr = getWorkingEnvironment() & "\Stapelverarbeitung\KopiererIN"

        Return tmpStr
    End Function


    Public Function GetEngineDirectory() As String
        ' Bin under the working environment is preferred; OP\Bin is returned when Bin is missing,
        ' without being checked itself.
        Dim tmpStr As String = getWorkingEnvironment() & "\Bin"
        If Not filemanager.ExistDirectory(tmpStr) Then tmpStr = getWorkingEnvironment() & "\OP\Bin"

        Return tmpStr
    End Function

    ''' <summary>
    ''' Only writes the install batch file and returns its path; running it is left to the caller.
    ''' </summary>
    Function Install_Service(ByVal name As String) As String

        Dim filemanager = New Filemanager
        Dim batchFile As String

        ' The batch is rewritten beside the executable only when one already exists there;
        ' otherwise it is written under the working environment's Assemblies folder and points at
        ' the project's bin\Debug executable. StreamWriter with False creates or truncates the
        ' file, and it throws if the Assemblies folder is missing.
        If filemanager.ExistFile(Path.Combine(arbeitsverz, "Assemblies\install_Service" & name & ".bat")) Then
            ' release Version:
            batchFile = Path.Combine(arbeitsverz, "Assemblies\install_Service" & name & ".bat")
            Dim newtask As New StreamWriter(batchFile, False)

            ' sc expects a space after each "=", and binPath is quoted so install paths containing
            ' spaces survive.
            newtask.WriteLine("sc create postStreamService" & name & " start= auto binPath= """ & Path.Combine(arbeitsverz, "postStreamService" & name & ".exe") & """")
            ' On failure the service restarts after 5000 ms, then after 30000 ms; the failure
            ' count resets after 300 seconds without a failure.
            newtask.WriteLine("sc failure postStreamService" & name & " reset= 300 actions= restart/5000/restart/30000")

            newtask.Close()

            Return Path.Combine(arbeitsverz, "Assemblies\install_Service" & name & ".bat")
        Else
            ' debug version:
            batchFile = Path.Combine(getWorkingEnvironment(), "Assemblies\install_Service" & name & ".bat")
            Dim newtask As New StreamWriter(batchFile, False)

            newtask.WriteLine("sc create postStreamService" & name & " start= auto binPath= """ & Path.Combine(getWorkingEnvironment(), "PostStream_Service_" & name & "\bin\Debug\postStreamService" & name & ".exe") & """")
            newtask.WriteLine("sc failure postStreamService" & name & " reset= 300 actions= restart/5000/restart/30000")

            newtask.Close()

            Return Path.Combine(getWorkingEnvironment(), "Assemblies\install_Service" & name & ".bat")
        End If

    End Function

    ''' <summary>
    ''' The serverRoot parameter shadows the module property, so the existence check and the release
    ''' paths use the caller's folder, while the fallback still uses getWorkingEnvironment.
    ''' </summary>
    Function Install_Service(ByVal name As String, ByVal serverRoot As String) As String

        Dim filemanager = New Filemanager
        Dim batchFile As String

        If filemanager.ExistFile(Path.Combine(serverRoot, "Assemblies\install_Service" & name & ".bat")) Then
            ' release Version:
            batchFile = Path.Combine(serverRoot, "Assemblies\install_Service" & name & ".bat")
            Dim newtask As New StreamWriter(batchFile, False)

            newtask.WriteLine("sc create postStreamService" & name & " start= auto binPath= """ & Path.Combine(serverRoot, "postStreamService" & name & ".exe") & """")
            newtask.WriteLine("sc failure postStreamService" & name & " reset= 300 actions= restart/5000/restart/30000")

            newtask.Close()

            Return Path.Combine(serverRoot, "Assemblies\install_Service" & name & ".bat")
        Else
            ' debug version:
            batchFile = Path.Combine(getWorkingEnvironment(), "Assemblies\install_Service" & name & ".bat")
            Dim newtask As New StreamWriter(batchFile, False)

            ' Plain concatenation here gives the same path Path.Combine would, because
            ' getWorkingEnvironment returns no trailing backslash.
            newtask.WriteLine("sc create postStreamService" & name & " start= auto binPath= """ & getWorkingEnvironment() & "\PostStream_Service_" & name & "\bin\Debug\postStreamService" & name & ".exe""")
            newtask.WriteLine("sc failure postStreamService" & name & " reset= 300 actions= restart/5000/restart/30000")

            newtask.Close()

            Return Path.Combine(getWorkingEnvironment(), "Assemblies\install_Service" & name & ".bat")
        End If

    End Function

    ''' <summary>
    ''' Writes the uninstall batch file and returns its path without running it; the existence check
    ''' picks the release or debug location exactly as Install_Service does.
    ''' </summary>
    Function Uninstall_Service(ByVal name As String) As String

        Dim filemanager = New Filemanager
        Dim batchFile As String

        If filemanager.ExistFile(Path.Combine(arbeitsverz, "Assemblies\uninstall_Service" & name & ".bat")) Then
            ' release Version:
            batchFile = arbeitsverz & "Assemblies\uninstall_Service" & name & ".bat"
            Dim newtask As New StreamWriter(batchFile, False)


            newtask.WriteLine("sc delete postStreamService" & name & " binPath= """ & Path.Combine(arbeitsverz, "postStreamService" & name & ".exe") & """")

            newtask.Close()

            Return Path.Combine(arbeitsverz, "Assemblies\uninstall_Service" & name & ".bat")
        Else
            ' debug version:
            batchFile = Path.Combine(getWorkingEnvironment(), "Assemblies\uninstall_Service" & name & ".bat")
            Dim newtask As New StreamWriter(batchFile, False)


            newtask.WriteLine("sc delete postStreamService" & name & " binPath= """ & Path.Combine(getWorkingEnvironment(), "PostStream_Service_" & name & "\bin\Debug\postStreamService" & name & ".exe") & """")

            newtask.Close()

            Return Path.Combine(getWorkingEnvironment(), "Assemblies\uninstall_Service" & name & ".bat")
        End If

    End Function

    ''' <summary>
    ''' As the overload above, but the release location is under the caller-supplied serverRoot,
    ''' which shadows the module property.
    ''' </summary>
    Function Uninstall_Service(ByVal name As String, ByVal serverRoot As String) As String

        Dim filemanager = New Filemanager
        Dim batchFile As String

        If filemanager.ExistFile(Path.Combine(serverRoot, "Assemblies\uninstall_Service" & name & ".bat")) Then
            ' release Version:
            batchFile = Path.Combine(serverRoot, "Assemblies\uninstall_Service" & name & ".bat")
            Dim newtask As New StreamWriter(batchFile, False)


            newtask.WriteLine("sc delete postStreamService" & name & " binPath= """ & Path.Combine(serverRoot, "postStreamService" & name & ".exe") & """")

            newtask.Close()

            Return Path.Combine(serverRoot, "Assemblies\uninstall_Service" & name & ".bat")
        Else
            ' debug version:
            batchFile = Path.Combine(getWorkingEnvironment(), "Assemblies\uninstall_Service" & name & ".bat")
            Dim newtask As New StreamWriter(batchFile, False)


            newtask.WriteLine("sc delete postStreamService" & name & " binPath= """ & Path.Combine(getWorkingEnvironment(), "PostStream_Service_" & name & "\bin\Debug\postStreamService" & name & ".exe") & """")

            newtask.Close()

            Return Path.Combine(getWorkingEnvironment(), "Assemblies\uninstall_Service" & name & ".bat")
        End If

    End Function

    ''' <summary>
    ''' Path of the legacy plain-text basic.config beside the executable, read line by line in
    ''' GetRoot and distinct from basicConfig.json.
    ''' </summary>
    Public Function Get_BasicConfig() As String
        Dim tmpStr As String

        tmpStr = arbeitsverz & "basic.config"
        Return tmpStr
    End Function

    Public Function GetRoot() As String

        ' Cleared first, so this call replaces any root InitConfig set and leaves it empty when
        ' neither config source is present.
        GlobalModule.serverRoot = String.Empty

        If filemanager.ExistFile(Get_BasicConfig()) Then

            Dim reader As New StreamReader(Get_BasicConfig())
            basicConfigZeilen.Clear()

            While Not reader.EndOfStream
                basicConfigZeilen.Add(reader.ReadLine())
            End While

            reader.Close()

            ' The root is taken from the eleventh line, index 10; ElementAt throws
            ' ArgumentOutOfRangeException when the file has fewer than eleven lines.
            GlobalModule.serverRoot = basicConfigZeilen.ElementAt(10)

            ' A root is accepted only when the server executable exists in it; otherwise the fixed
            ' default install folder under Program Files (x86) is used.
            If Not File.Exists(Path.Combine(GlobalModule.serverRoot, "PostStreamAppServer.exe")) Then
                GlobalModule.serverRoot = "C:\Program Files (x86)\CyveZo\PostStream Server"
            End If

        Else

            ' The JSON config is consulted only when the legacy file is absent, and receives the
            ' same executable check and default fallback.
            If BasicConfigJson.Exists Then
                GlobalModule.serverRoot = BasicConfigJson.PsRoot

                If Not File.Exists(Path.Combine(GlobalModule.serverRoot, "PostStreamAppServer.exe")) Then
                    GlobalModule.serverRoot = "C:\Program Files (x86)\CyveZo\PostStream Server"
                End If
            End If
        End If

        Return GlobalModule.serverRoot
    End Function

    ''' <summary>
    ''' Looks up the document's history entry by its GUID and combines the current owner's user
    ''' folder with the stored file name; the result is empty when no entry exists.
    ''' </summary>
    Public Function SearchDocInHistorie(ByVal _guid As String) As String
        Dim foundDocIn As String = String.Empty
        Dim userPath As String = String.Empty
        Dim tmpHistObj As Historie = Nothing
        Try
            tmpHistObj = DocumentRepositorie.GetDocInHist(_guid)

            If tmpHistObj IsNot Nothing Then
                ' Only versions V_3 and V_4 select a user-path lookup; for any other version
                ' userPath stays empty and Path.Combine returns just the file name.
                If BasicConfigJson.PsVersion = SW_Info.PsVersion.V_3 Then
                    userPath = LoginRepository.GetUserFilePathByUsernameV3(tmpHistObj.User_aktuell)
                ElseIf BasicConfigJson.PsVersion = SW_Info.PsVersion.V_4 Then
                    userPath = LoginRepository.GetUserFilePathByUsernameV4(tmpHistObj.User_aktuell)
                End If

                foundDocIn = Path.Combine(userPath, tmpHistObj.Filename)
            End If
        Catch ex As Exception

            Throw
        End Try

        Return foundDocIn
    End Function

    ''' <summary>
    ''' Combines the configured archive path with the archived name found for the GUID, for example
    ''' D:\Archiv and a.pdf give D:\Archiv\a.pdf; an empty name leaves the result empty.
    ''' </summary>
    Public Function SearchDocInArchiv(ByVal _guid As String) As String
        Dim archivPath As String = SettingsJson.ArchivSet.ArchivPfad
        Dim foundDocIn As String = String.Empty
        Try
            Dim archivDocName As String = DocumentRepositorie.GetDocInArchiv(_guid)

            If archivDocName IsNot String.Empty Then
                foundDocIn = Path.Combine(archivPath, archivDocName)

            End If
        Catch ex As Exception
            Throw
        End Try

        Return foundDocIn
    End Function

End Module
