Namespace Global.TORTERIO.TORTERIOTools
    Public Module TORTERIOMessaging
        Public Enum MsgTypes : MsgTypeAll : End Enum

        ''' <summary>
        ''' Shared by all callers and only ever appended to, so a message keeps its position.
        ''' </summary>
        Private messages As New List(Of String)

        ''' <summary>
        ''' The count is the position the next message will take; passing it later to MessagesShow
        ''' prints only what was added since.
        ''' </summary>
        Function MessagesLastID(msgType As MsgTypes) As Long
            Return messages.Count
        End Function

        Sub MessageAdd2(text As String, ex As Exception, msgType As MsgTypes, flag As Boolean, owner As Object)
            messages.Add(text & If(ex Is Nothing, "", ": " & ex.Message))
        End Sub

        Sub MessagesShow(fromID As Long, msgType As MsgTypes, owner As Object, flag1 As Boolean, flag2 As Boolean, flag3 As Boolean)
            ' Skips the first fromID messages and writes the rest to the active editor, each
            ' ending in a line feed.
            Application.DocumentManager.MdiActiveDocument.Editor.WriteMessage(String.Concat(messages.Skip(fromID).Select(Function(m) m & vbLf)))
        End Sub
    End Module
End Namespace
