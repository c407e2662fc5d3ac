' Supplies fixed installation paths for the server, client and updater programs, plus a scratch
' folder under the user's temp directory. Every property works out its value again on each read
' and nothing is cached, so callers may read them as often as they like. The install root is
' chosen on each call from the operating system's bitness: 64-bit Windows gives the Program Files
' (x86) root, and 32-bit Windows gives the plain Program Files root. Each directory property and
' its matching full-path property repeat the same folder name as a literal, so renaming a folder
' means changing both.
Imports System.IO

Namespace Helfer
Public Module PostStreamPathVariables

    ''' <summary>
    ''' server directory path
    ''' </summary>
    ReadOnly Property serverdirectory As String
        Get

            ' Is64BitOperatingSystem reports the operating system, not the running process, so a
            ' 32-bit process on 64-bit Windows still gets the (x86) root. On such a machine the
            ' server directory becomes C:\Program Files (x86)\Example Software AG\PostStream
            ' Server.
            If Environment.Is64BitOperatingSystem Then
                Return Path.Combine("C:\Program Files (x86)\Example Software AG", "PostStream Server")
            Else
                Return Path.Combine("C:\Program Files\Example Software AG", "PostStream Server")
            End If

        End Get
    End Property

    ''' <summary>
    ''' Server file path 
    ''' </summary>
    ReadOnly Property serverfullpath As String
        Get

            If Environment.Is64BitOperatingSystem Then
                ' This is the same folder as serverdirectory with the executable name appended;
                ' Path.Combine joins the three segments with backslashes.
                Return Path.Combine("C:\Program Files (x86)\Example Software AG", "PostStream Server", "PostStreamAppServer.exe")
            Else
                Return Path.Combine("C:\Program Files\Example Software AG", "PostStream Server", "PostStreamAppServer.exe")
            End If
        End Get
    End Property

    ''' <summary>
    ''' client directory
    ''' </summary>
    ReadOnly Property clientdirectory As String
        Get
            If Environment.Is64BitOperatingSystem Then
                Return Path.Combine("C:\Program Files (x86)\Example Software AG", "PostStream Client")
            Else
                Return Path.Combine("C:\Program Files\Example Software AG", "PostStream Client")
            End If
        End Get
    End Property

    ''' <summary>
    ''' client application full path
    ''' </summary>
    ReadOnly Property clientfullpath As String
        Get
            If Environment.Is64BitOperatingSystem Then
                Return Path.Combine("C:\Program Files (x86)\Example Software AG", "PostStream Client", "PostStreamAppClient.exe")
            Else
                Return Path.Combine("C:\Program Files\Example Software AG", "PostStream Client", "PostStreamAppClient.exe")
            End If
        End Get
    End Property

    ''' <summary>
    ''' updater directory
    ''' </summary>
    ReadOnly Property updaterdirectory As String
        Get
            If Environment.Is64BitOperatingSystem Then
                Return Path.Combine("C:\Program Files (x86)\Example Software AG", "postStream Client-Updater")
            Else
                Return Path.Combine("C:\Program Files\Example Software AG", "postStream Client-Updater")
            End If
        End Get
    End Property

    ''' <summary>
    ''' updater application full path
    ''' </summary>
    ReadOnly Property updaterfullpath As String
        Get
            If Environment.Is64BitOperatingSystem Then
                Return Path.Combine("C:\Program Files (x86)\Example Software AG", "postStream Client-Updater", "postStream-Client-Updater.exe")
            Else
                Return Path.Combine("C:\Program Files\Example Software AG", "postStream Client-Updater", "postStream-Client-Updater.exe")
            End If
        End Get
    End Property

    ReadOnly Property postStreamTempDirectory As String
        Get
            Dim _tempdirectory As String = Path.Combine(My.Computer.FileSystem.SpecialDirectories.Temp, "PostStreamTemp")
            ' CreateDirectory does nothing when the folder already exists, so repeated reads do no
            ' harm. If the folder cannot be created it throws, and that exception reaches whoever
            ' read the property.
            Directory.CreateDirectory(_tempdirectory)

            Return _tempdirectory
        End Get
    End Property

End Module
End Namespace
