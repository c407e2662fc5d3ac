Imports System.Threading
Imports System.Windows.Forms

''' <summary>
''' Under Xvfb nobody clicks: this answers each window that the code under test opens while it is
''' in use. A message box is closed; a file dialog gets FileName typed in and is accepted.
''' </summary>
Public NotInheritable Class DialogAnswer
    Implements IDisposable

    Private ReadOnly handled As New HashSet(Of Form)
    Private ReadOnly fileName As String
    Private ReadOnly worker As Thread
    Private stopped As Boolean

    ''' <summary>How many windows were answered.</summary>
    Public ReadOnly Property Count As Integer
        Get
            SyncLock handled
                Return handled.Count
            End SyncLock
        End Get
    End Property

    Public Sub New(Optional fileName As String = Nothing)
        Me.fileName = fileName
        worker = New Thread(AddressOf Watch) With {.IsBackground = True}
        worker.Start()
    End Sub

    Private Sub Watch()
        While Not stopped
            Thread.Sleep(100)
            Try
                For Each f As Form In Application.OpenForms.Cast(Of Form).ToList()
                    SyncLock handled
                        If Not handled.Add(f) Then Continue For
                    End SyncLock
                    f.BeginInvoke(New Action(Sub() Answer(f)))
                Next
            Catch ex As InvalidOperationException
                ' The list of open forms changed while it was read: look again.
            End Try
        End While
    End Sub

    Private Sub Answer(f As Form)
        Dim nameBox = f.Controls.OfType(Of ComboBox).FirstOrDefault(Function(c) c.DropDownStyle <> ComboBoxStyle.DropDownList)
        If fileName IsNot Nothing AndAlso nameBox IsNot Nothing AndAlso f.AcceptButton IsNot Nothing Then
            nameBox.Text = fileName
            f.AcceptButton.PerformClick()
        Else
            f.Close()
        End If
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        stopped = True
        worker.Join()
    End Sub

End Class
