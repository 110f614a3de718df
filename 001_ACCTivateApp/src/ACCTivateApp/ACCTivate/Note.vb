Namespace ACCTivateApp.ACCTivate
Public Class Note

    ''' <summary>
    ''' Returns the notes linked to one GUIDLink, newest first by DateAdded, with the Columns text
    ''' placed as given in the select list and Skip and Count handed on to ReturnDataSet with the
    ''' tbNotes table name.
    ''' </summary>
    Public Shared Function GetNotes(Session As Session, GUIDLink As Guid, Skip As Integer, Count As Integer, Columns As String) As DataSet
        Dim cmd As New SqlClient.SqlCommand
        cmd.CommandText = "Select " & Columns & " from tbNotes Where GUIDLink = @GUIDLink Order By DateAdded Desc"
        cmd.Parameters.Add("@GUIDLink", SqlDbType.UniqueIdentifier).Value = GUIDLink
        Return Session.Connections.ReturnDataSet(cmd, "tbNotes", Skip, Count, False)
    End Function

    Public Shared Function AddNote(Session As Session, GUIDLink As Guid, NoteType As String, DateAdded As DateTime, AddedBy As String, ReminderDate As DateTime,
                                   AssignedTo As String, Note As String) As Guid
        Dim cmd As New SqlClient.SqlCommand
        ' The key is made here rather than by the database, so the caller gets the new row's
        ' GUIDNotes without reading it back.
        Dim newguid As Guid = Guid.NewGuid()
        cmd.CommandText = "Insert Into tbNotes (GUIDNotes, GUIDLink, NoteType, DateAdded, AddedBy, Note, AssignedTo, ReminderDate) Values (@GUIDNotes, @GUIDLink, @NoteType, @DateAdded, @AddedBy, @Note, @AssignedTo, @ReminderDate)"
        cmd.Parameters.Add("@GUIDNotes", SqlDbType.UniqueIdentifier).Value = newguid
        cmd.Parameters.Add("@GUIDLink", SqlDbType.UniqueIdentifier).Value = GUIDLink
        cmd.Parameters.Add("@NoteType", SqlDbType.VarChar).Value = NoteType
        cmd.Parameters.Add("@DateAdded", SqlDbType.DateTime).Value = DateAdded
        cmd.Parameters.Add("@AddedBy", SqlDbType.VarChar).Value = AddedBy
        cmd.Parameters.Add("@Note", SqlDbType.Text).Value = Note
        ' VB treats Nothing as equal to "", so an empty or Nothing AssignedTo stores NULL.
        cmd.Parameters.Add("@AssignedTo", SqlDbType.VarChar).Value = IIf(AssignedTo <> "", AssignedTo, DBNull.Value)
        ' ReminderDate depends on AssignedTo, not on itself: with AssignedTo "" the given date is
        ' dropped and NULL stored.
        cmd.Parameters.Add("@ReminderDate", SqlDbType.DateTime).Value = IIf(AssignedTo <> "", ReminderDate, DBNull.Value)
        Session.Connections.ExecuteADODotNetCommand(cmd)
        Return newguid
    End Function

End Class
End Namespace
