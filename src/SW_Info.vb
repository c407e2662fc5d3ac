Public Module SW_Info

    ''' <summary> Ist die Firma LORVIFEN wird true benötigt.
    ''' Wenn nicht dann FALSE. </summary>
    Public Property FirmaIsLORVIFEN As Boolean = True

    ''' <summary> Der Name der Software
    ''' Default: String.Empty </summary>
    Public Property SoftwareName As String

    ''' <summary> Das Icon welches bei der Software gebraucht wird. </summary>
    Public Property SoftwareIcon As Drawing.Icon

    ''' <summary> Das Hauptbild von der Software welches in der Easy Config zu sehen ist. 1248 x 702 </summary>
    Public Property SoftwareBild As Drawing.Bitmap

    ''' <summary> Das Postfachbild welches überall als Icon zu sehen ist. 128 x 128 </summary>
    Public Property SoftwarePostfachBild As Drawing.Bitmap

    ''' <summary> Das Archivbild welches überall als Icon zu sehen ist. 128 x 128 </summary>
    Public Property SoftwareArchivBild As Drawing.Bitmap

    ''' <summary> Das Konfigbild welches überall als Icon zu sehen ist. 128 x 128 </summary>
    Public Property SoftwareSettingsBild As Drawing.Bitmap

    ''' <summary> Der Kundenspezifische Name 
    ''' Default: String.Empty
    ''' </summary>
    Public Property SoftwareKunde As String = String.Empty

    ''' <summary> Ist der Pfad der PostStream Client mit Meta
    ''' Default: "Example Software GmbH\PostStream Client" </summary>
    Public Property SoftwareClientPath As String = "Example Software GmbH\PostStream Client"

    ''' <summary>
    ''' This field has no initializer, so it starts as Demo, the first member with value 0.
    ''' </summary>
    Public VersionsFlag As VersionEnum

    Public Enum VersionEnum
        Demo
        Professional
    End Enum

    Public Property ftp As String = "ftp://vendor.example/Lizenzen"

    Public Property ftpLoginUser As String = "ftp_user"

    Public Property ftpLoginPW As String = "<FTP_PASSWORD>"

    ''' <summary> Die Anzahl an erlaubten Clients in der Version Demo. </summary>
    Public Property demoClientLimit As Integer = 10

    ''' <summary> Die größe der Archiv Datenbank in MB. </summary>
    Public Property demoArchivLimit As ULong = 1000

    Public Property demoLandingPage As String = "http://www.vendor.example/dms-software.html"
    ''' <summary> Login für den SQLServer </summary>
    Public Property sqlServerLogin As String = "sa"

    ''' <summary> Passwort für den SQLServer Login </summary>
    Public Property password As String = "<SQL_PASSWORD>"

    ''' <summary> DB Name </summary>
    Public Property database As String = "Documents"

    ''' <summary> DB Name </summary>
    Public Property database_Metadaten As String = "Metadaten"

    ''' <summary> DB Name </summary>
    Public Property database_Gelernt As String = "Gelernt"

    ''' <summary> DB Name </summary>
    Public Property database_Interfaces As String = "Interfaces"

    ''' <summary> DB Name </summary>
    Public Property database_Autoimporter As String = "Autoimporter"

    ''' <summary> DB Name </summary>
    Public Property database_KlippaKunden As String = "KlippaKunden"

    ''' <summary> DB Name </summary>
    Public Property database_ServerClientCommunication As String = "ServerClientCommunication"

    ''' <summary> DB Name </summary>
    Public Property database_MSSQLSettings As String = "Settings"

    ''' <summary>
    ''' BasicConfig.PsVersion stores these members as integers. Reordering them changes what stored
    ''' files mean.
    ''' </summary>
    Public Enum PsVersion
        V_3
        V_4
    End Enum

    Public Property SQLServerName As String


    Public Property InstanceName As String


    ''' <summary>
    ''' This is an Integer, while BasicConfig.DbServerPort is a string, so the two need converting
    ''' between them.
    ''' </summary>
    Public Property InstancePort As Integer


    Public Property InstanceSetting As String


    ''' <summary>
    ''' BasicConfigJson must be loaded before this runs. When Exists is False, the default branding
    ''' is used and Branding and Cloud are ignored.
    ''' </summary>
    Public Sub SetBranding()
        ' Prüfen ob Basic Config existiert
        If BasicConfigJson.Exists = False Then
            FirmaIsLORVIFEN = True
        Else

            ' Prüfen welches Branding hinterlegt ist in der config.json
            If BasicConfigJson.Branding <> String.Empty Then
                ' The value is lowercased before comparing, so "PostStream" matches in any letter
                ' case.
                Select Case BasicConfigJson.Branding.ToLower

                    Case "poststream"
                        FirmaIsLORVIFEN = True

                    Case ""         ' Default bleibt in PostStream
                        FirmaIsLORVIFEN = True

                    Case Else
                        ' Any other value is copied into SoftwareName unchanged, keeping its
                        ' letter case.
                        FirmaIsLORVIFEN = False
                        ' Branding muss geändert werden
                        SoftwareName = BasicConfigJson.Branding

                End Select
            Else
                FirmaIsLORVIFEN = True
            End If

            ' Wird eine Cloud verwendet?
            If BasicConfigJson.Cloud <> String.Empty Then
                ' An empty Cloud leaves SoftwareKunde at its current value instead of clearing it.
                SoftwareKunde = BasicConfigJson.Cloud
            End If

        End If

        ' This runs whether or not a config exists. Every branch below assigns the icon and all
        ' four bitmaps.
        If FirmaIsLORVIFEN = True Then

            SoftwareName = "PostStream"
            SoftwareIcon = My.Resources.LogoPS
            SoftwareBild = My.Resources.PS_Logo_hochaufloesend
            SoftwarePostfachBild = My.Resources.poststream_postfach
            SoftwareArchivBild = My.Resources.poststream_archiv
            SoftwareSettingsBild = My.Resources.poststream_konfig

        Else

            ' These two names are compared case-sensitively against the Branding text as written.
            ' Any other value, including these names in a different case, falls through to the
            ' default branch. That branch resets SoftwareName to "PostStream".
            If SoftwareName = "LV Prozess-Manager" Then

                SoftwareIcon = My.Resources.LogoLVK
                SoftwareBild = My.Resources.LV_Prozess_Manager2
                SoftwarePostfachBild = My.Resources.prozessmanager_postfach
                SoftwareArchivBild = My.Resources.prozessmanager_archiv
                SoftwareSettingsBild = My.Resources.prozessmanager_konfig

            ElseIf SoftwareName = "Dorlefen Archiv" Then

                SoftwareIcon = My.Resources.LogoDorlefen2
                SoftwareBild = My.Resources.Dorlefen_Archiv_Logo2
                SoftwarePostfachBild = My.Resources.dorlefen_postfach2
                SoftwareArchivBild = My.Resources.dorlefen_archiv2
                SoftwareSettingsBild = My.Resources.dorlefen_konfig2

            Else
                ' Default
                SoftwareName = "PostStream"
                SoftwareIcon = My.Resources.LogoPS
                SoftwareBild = My.Resources.PS_Logo_hochaufloesend
                SoftwarePostfachBild = My.Resources.poststream_postfach
                SoftwareArchivBild = My.Resources.poststream_archiv
                SoftwareSettingsBild = My.Resources.poststream_konfig
            End If

        End If
    End Sub
End Module
