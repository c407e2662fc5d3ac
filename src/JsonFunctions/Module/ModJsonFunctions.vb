' Loads and saves the program's JSON files (basic config, registration key, settings and per-user
' settings) with Newtonsoft, each read/write pair mapping one model type to one file path. A read
' function returns a freshly built default object when the file is missing, empty or fails to
' load; otherwise it returns the deserialized object, and an Exists (or Exits) flag tells the
' caller which case occurred. The write functions serialize with indentation, overwrite the whole
' target file, and return False only when the object is Nothing or an exception is thrown. Only
' the basic-config functions touch the user interface, through a message box or a save dialog.
Imports System.IO
Imports System.Text
Imports System.Windows.Forms
Imports Newtonsoft.Json
Imports Newtonsoft.Json.Linq
Imports PostStream_Core_API.JsonFunctions.Models

Namespace JsonFunctions.Module
Public Module ModJsonFunctions

    ''' <summary>
    ''' Liest Basic-Config
    ''' </summary>
    ''' <returns>BasicConfig Objekt</returns>
    Public Function ReadBasicConfig(Optional optionalPathBasicConf As String = "") As BasicConfig
        Dim jsonString As String = String.Empty
        Dim obj As New BasicConfig

        ' Sources are tried in a fixed order: pathBasicConfig first, then optionalPathBasicConf
        ' only when the primary file is missing and an optional path was passed, then
        ' alternatPathBasicConfig. Because these are ElseIf branches, an optional path that does
        ' not exist ends the search: the alternate file is not consulted and Exists is never
        ' assigned, so it keeps whatever a new BasicConfig holds.
        If File.Exists(pathBasicConfig) Then

            Try

                jsonString = File.ReadAllText(pathBasicConfig)

                If jsonString IsNot String.Empty Then
                    obj = JsonConvert.DeserializeObject(Of BasicConfig)(jsonString)
                    ' Because obj was just replaced by the parsed object, this assignment
                    ' overrides any value that deserialization put into Exists.
                    obj.Exists = True
                Else
                    obj.Exists = False
                End If

            Catch ex As Exception
                ' Read and parse errors in this function are shown to the user in a blocking
                ' message box, unlike the other read functions here.
                MsgBox("ModJsonFunctions.ReadBasicConfig: " + ex.Message)
                obj.Exists = False
            End Try

        ElseIf optionalPathBasicConf IsNot String.Empty Then

            If File.Exists(optionalPathBasicConf) Then

                Try

                    jsonString = File.ReadAllText(optionalPathBasicConf)

                    If jsonString IsNot String.Empty Then
                        obj = JsonConvert.DeserializeObject(Of BasicConfig)(jsonString)
                        obj.Exists = True
                    Else
                        obj.Exists = False
                    End If

                Catch ex As Exception
                    MsgBox("ModJsonFunctions.ReadBasicConfig: " + ex.Message)
                    obj.Exists = False
                End Try
            End If
        ElseIf File.Exists(alternatPathBasicConfig) Then

            Try

                jsonString = File.ReadAllText(alternatPathBasicConfig)

                If jsonString IsNot String.Empty Then
                    obj = JsonConvert.DeserializeObject(Of BasicConfig)(jsonString)
                    obj.Exists = True
                Else
                    obj.Exists = False
                End If

            Catch ex As Exception
                MsgBox("ModJsonFunctions.ReadBasicConfig: " + ex.Message)
                obj.Exists = False
            End Try
        Else
            obj.Exists = False
        End If

        Return obj


    End Function


    ''' <summary>
    ''' Schreibt Basic Config Json
    ''' </summary>
    ''' <param name="obj">Objekt</param>
    ''' <param name="sFileDialog">Save-Dialog kein TimeOut</param>
    ''' <param name="opSavePath">optionaler Speicherpfad</param>
    ''' <param name="setupPath">wenn Setup auf DVD überschreiben</param>
    ''' <returns>Success</returns>
    Public Function WriteBasicConfig(obj As BasicConfig, Optional sFileDialog As SaveFileDialog = Nothing, Optional opSavePath As String = "", Optional setupPath As String = "") As Boolean

        Dim success As Boolean = False

        Dim jsonString As String = String.Empty

        If obj IsNot Nothing Then

            Try

                jsonString = JsonConvert.SerializeObject(obj, Formatting.Indented)

                ' With a dialog, nothing is written until the user confirms. The chosen file is
                ' written first, then opSavePath and setupPath if given, so the same JSON can land
                ' in up to three places.
                If sFileDialog IsNot Nothing Then

                    sFileDialog.Filter = "Config Json|*.json"
                    sFileDialog.Title = "Einstellungen in Datei speichern"
                    sFileDialog.FileName = "basicConfig.json"

                    If sFileDialog.ShowDialog() = DialogResult.OK Then

                        File.WriteAllText(sFileDialog.FileName, jsonString, Encoding.UTF8)

                        If opSavePath IsNot String.Empty Then
                            File.WriteAllText(opSavePath, jsonString, Encoding.UTF8)
                        End If

                        If setupPath IsNot String.Empty Then
                            File.WriteAllText(setupPath, jsonString, Encoding.UTF8)
                        End If

                    End If
                Else
                    ' Without a dialog, opSavePath replaces pathBasicConfig as the target rather
                    ' than adding to it, and setupPath is ignored.
                    If opSavePath IsNot String.Empty Then
                        File.WriteAllText(opSavePath, jsonString, Encoding.UTF8)
                    Else
                        File.WriteAllText(pathBasicConfig, jsonString, Encoding.UTF8)
                    End If

                End If

                ' This line is also reached when the user cancels the dialog, so True means only
                ' that no exception occurred, not that a file was written.
                success = True

            Catch ex As Exception
                success = False
            End Try

        End If

        Return success

    End Function


    ''' <summary>
    ''' Liest den RegKey Json
    ''' </summary>
    ''' <returns></returns>
    Function ReadRegKey() As RegKeys

        Dim jsonString As String = String.Empty
        Dim obj As New RegKeys

        ' A missing file leaves Exists unassigned, so the returned object carries the RegKeys
        ' default for it.
        If File.Exists(pathRegKeyJson) Then

            Try

                jsonString = File.ReadAllText(pathRegKeyJson)

                If jsonString IsNot String.Empty Then
                    obj = JsonConvert.DeserializeObject(Of RegKeys)(jsonString)
                    obj.Exists = True
                Else
                    obj.Exists = False
                End If

            Catch ex As Exception
                ' Failures here are swallowed without any message; the caller learns of them only
                ' through Exists.
                obj.Exists = False
            End Try

        End If

        Return obj

    End Function

    ''' <summary>
    ''' Schreibt den Regkey json
    ''' </summary>
    ''' <param name="obj">Regkey</param>
    ''' <returns>success</returns>
    Function WriteJsonRegKey(obj As RegKeys) As Boolean

        Dim success As Boolean = False

        Dim jsonString As String = String.Empty

        If obj IsNot Nothing Then

            Try
                jsonString = JsonConvert.SerializeObject(obj, Formatting.Indented)
                ' This overload writes UTF-8 without a byte-order mark, whereas the other writers
                ' here pass Encoding.UTF8 and so write one; ReadAllText accepts both.
                File.WriteAllText(pathRegKeyJson, jsonString)
                success = True
            Catch ex As Exception
                success = False
            End Try

        End If

        Return success

    End Function

    ''' <summary>
    ''' Liest die Einstellungen
    ''' </summary>
    ''' <returns>Liefert Einstellungen aus Json</returns>
    Function ReadSettings() As Settings
        Dim jsonString As String = String.Empty
        Dim obj As New Settings

        If File.Exists(pathSettingsJson) Then
            Try
                jsonString = File.ReadAllText(pathSettingsJson)

                ' An empty file leaves Exists unassigned here, so the caller sees the default
                ' value of a new Settings.
                If jsonString IsNot String.Empty Then
                    obj = JsonConvert.DeserializeObject(Of Settings)(jsonString)
                    obj.Exists = True
                End If
            Catch ex As Exception
                obj.Exists = False
            End Try

        Else
            obj.Exists = False
        End If

        Return obj

    End Function

    ''' <summary>
    ''' Schrecibt die Einstellungen oder bestimmt den Pfad
    ''' </summary>
    ''' <param name="obj">settings object</param>
    ''' <param name="opSavePath">optionaler Speicherpfad</param>
    ''' <returns> Returns success</returns>
    Function WriteSettingsJson(obj As Settings, Optional opSavePath As String = "") As Boolean

        Dim success As Boolean = False

        Dim jsonString As String = String.Empty

        If obj IsNot Nothing Then

            Try

                jsonString = JsonConvert.SerializeObject(obj, Formatting.Indented)

                If opSavePath IsNot String.Empty Then
                    File.WriteAllText(opSavePath, jsonString, Encoding.UTF8)
                Else
                    File.WriteAllText(pathSettingsJson, jsonString, Encoding.UTF8)
                End If
                success = True

            Catch ex As Exception
                success = False
            End Try

        End If

        Return success
    End Function



    ''' <summary>
    ''' liest die User Config
    ''' </summary>
    ''' <param name="uuid">uuid benutzer</param>
    ''' <returns>UserSettings Objekt </returns>
    Function ReadUserConfig(uuid As String) As UserSettings

        Dim jsonString As String = String.Empty
        ' The file name is the uuid plus a fixed suffix: uuid abc12 gives abc12_user.json inside
        ' pahtUserSettingsJson. A Nothing uuid concatenates as empty, giving just _user.json.
        Dim fileName As String = uuid + "_user.json"
        Dim pathUserJson As String = Path.Combine(pahtUserSettingsJson, fileName)
        Dim obj As New UserSettings

        If File.Exists(pathUserJson) Then

            Try

                jsonString = File.ReadAllText(pathUserJson)

                If jsonString IsNot String.Empty Then
                    obj = JsonConvert.DeserializeObject(Of UserSettings)(jsonString)
                    ' The model's flag is spelled Exits; it plays the role that Exists plays for
                    ' the other types.
                    obj.Exits = True
                End If

            Catch ex As Exception
                obj.Exits = False
            End Try

        Else
            obj.Exits = False
        End If

        Return obj

    End Function

    ''' <summary>
    ''' schreibt User Json
    ''' </summary>
    ''' <param name="userSet">userSetting Objekt</param>
    ''' <returns>success</returns>
    Function WriteUserSettings(userSet As UserSettings) As Boolean

        Dim success As Boolean = False

        Dim jsonString As String = String.Empty

        If userSet IsNot Nothing Then

            ' Builds the same file name as ReadUserConfig, from userSet.Uuid, so a later read
            ' finds this file only if the same uuid is passed.
            Dim fileName As String = userSet.Uuid + "_user.json"
            Dim pathUserJson As String = Path.Combine(pahtUserSettingsJson, fileName)

            Try

                jsonString = JsonConvert.SerializeObject(userSet, Formatting.Indented)
                ' WriteAllText creates or truncates the file; if the folder is missing, the
                ' exception is caught and False is returned.
                File.WriteAllText(pathUserJson, jsonString, Encoding.UTF8)

                success = True

            Catch ex As Exception
                success = False
            End Try

        End If

        Return success
    End Function

End Module
End Namespace
