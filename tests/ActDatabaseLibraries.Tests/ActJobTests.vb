Imports System.Data.Common
Imports System.IO
Imports System.Windows.Forms
Imports ActDatabaseLibraries
Imports Xunit

''' <summary>
''' The ACT! jobs of ActDatabaseLibraries on the test's ACT database file (ActDatabase.xml), read
''' and shown through the ACT! stand-in.
''' </summary>
Public Class ActJobTests

    Private Shared ReadOnly DatabasePath As String = Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "ActDatabase.xml")

    ' The contacts, and each contact's activities and notes, come back as rows of the typed
    ' tables, dates as dates; disposing of the readers ends the reading.
    <Fact>
    Public Sub ReadsContactsActivitiesAndNotes()
        Dim contacts As New ACTDataReader("ACT_Contact", DatabasePath)
        Assert.Equal(3, contacts.GetItemCount())
        Assert.True(contacts.MoveFirst())
        Dim row As DataRow = contacts.CurrentRow
        Assert.Equal("ACT_Contact", row.Table.TableName)
        Assert.Equal("John", row("First Name"))
        Assert.Equal("john.smith@acme.example", row("E-mail Address"))
        Assert.Equal(New DateTime(2004, 3, 1, 10, 0, 0), row("Edit Timestamp"))
        Assert.True(row.IsNull("Fax"))
        Assert.True(contacts.MoveNext())
        Assert.Equal("Mary", contacts.CurrentRow("First Name"))
        Assert.True(contacts.MoveNext())
        Assert.False(contacts.MoveNext())
        Assert.Null(contacts.CurrentRow)
        contacts.Dispose()

        Dim activities As New ACTDataReader("ACT_Activity", "ContactID", "C1", DatabasePath)
        Assert.Equal(2, activities.GetItemCount())
        activities.MoveFirst()
        Assert.Equal("Call about the order", activities.CurrentRow("Regarding"))
        Assert.Equal(New DateTime(2004, 3, 15, 9, 30, 0), activities.CurrentRow("Date/Time"))
        activities.MoveNext()
        Assert.Equal("A2", activities.CurrentRow("Unique ID"))
        activities.Dispose()

        Dim notes As New ACTDataReader("ACT_NoteHistory", "ContactID", "C2", DatabasePath)
        Assert.Equal(1, notes.GetItemCount())
        notes.MoveFirst()
        Assert.Equal("Signed contract", notes.CurrentRow("Regarding"))
        Assert.Equal("Attachment", ACTFields.GetTextFromType(CType(CInt(notes.CurrentRow("Type")), ACTFields.NoteHistoryTypes)))
        notes.Dispose()
    End Sub

    ' A contact with no notes gives a reader with no rows; a path that names no file is refused.
    <Fact>
    Public Sub EmptyScopeHasNoRowsAndMissingFileIsRefused()
        Dim notes As New ACTDataReader("ACT_NoteHistory", "ContactID", "C3", DatabasePath)
        Assert.Equal(0, notes.GetItemCount())
        Assert.False(notes.MoveFirst())
        Assert.Null(notes.CurrentRow)
        notes.Dispose()
        Assert.Throws(Of ArgumentException)(Function() New ACTDataReader("ACT_Contact", DatabasePath & ".missing"))
    End Sub

    ' A contact, an activity and a note open in ACT!, whose window shows the contact with
    ' its activities and notes.
    <Fact>
    Public Sub OpensContactActivityAndNoteInAct()
        Dim act As New ActApplicationObject(DatabasePath)
        act.OpenContact("C1")
        Assert.Contains("First Name: John", ActWindowText("C1"))

        act.OpenActivity("A2", "C1")
        Assert.Contains("Regarding: Quarterly review", ActWindowText("C1"))

        act.OpenNote("N2", "C2")
        Dim shown As String = ActWindowText("C2")
        Assert.Contains("First Name: Mary", shown)
        Assert.Contains("Regarding: Signed contract", shown)
        Assert.DoesNotContain("John", shown)
    End Sub

    ' The adapter gives the columns of a table's schema and the rows of an object, and an update
    ' of the filled data set finds the table that the fill made.
    <Fact>
    Public Sub AdapterFillsSchemaAndRowsAndUpdatesThem()
        Dim schema As DataTable() = New ACTDataAdapter("Activity", DatabasePath).FillSchema(New DataSet(), SchemaType.Source)
        Assert.True(schema(0).Columns.Contains("Regarding"))

        Dim contacts As New ACTDataAdapter("Contact", DatabasePath)
        Dim filled As New DataSet()
        Assert.Equal(3, contacts.Fill(filled))
        Assert.Equal(0, contacts.Update(filled))

        ' An adapter made from a command reads the command's table.
        Dim command As New ACTCommand()
        command.PrimaryTable = "Contact"
        Assert.Equal(3, New ACTDataAdapter(command, New ACTConnection(DatabasePath)).Fill(New DataSet()))

        ' A mapped table that the data set lacks is made under its mapped names, or skipped
        ' under Ignore, as groups are when their tables are missing.
        Dim mapped As New ACTDataAdapter("Contact", DatabasePath)
        mapped.TableMappings.Add(New DataTableMapping("Contact", "People", New DataColumnMapping() {New DataColumnMapping("First Name", "FirstName")}))
        Dim people As New DataSet()
        Assert.Equal(3, mapped.Fill(people))
        Assert.Equal("John", people.Tables("People").Rows(0)("FirstName"))
        mapped.MissingSchemaAction = MissingSchemaAction.Ignore
        Assert.Equal(0, mapped.Fill(New DataSet()))
        Dim groups As New ACTDataAdapter("Group", DatabasePath)
        groups.TableMappings.Add("ACT_GroupMembers", "Members")
        Dim grouped As New DataSet()
        groups.Fill(grouped)
        Assert.Equal("Members", grouped.Tables("ACT_Group").ChildRelations(0).ChildTable.TableName)
        groups.MissingSchemaAction = MissingSchemaAction.Ignore
        Assert.Equal(0, groups.Fill(New DataSet()))
    End Sub

    Private Shared Function ActWindowText(ByVal contactId As String) As String
        For Each window As Form In Application.OpenForms
            If window.Visible AndAlso window.Text = "ACT! - " & contactId Then Return window.Controls(0).Text
        Next
        Throw New Xunit.Sdk.XunitException("No ACT! window shows contact " & contactId)
    End Function

End Class
