' Maps each kind of record object (contact, activity, sale, note/history, e-mail, group, list
' table, members) to an ordered list of numeric field IDs and a parallel list of column labels
' read from that object's Fields collection. The constructor reads the object's late-bound Name,
' builds the matching shared ID list on first use, points ACTFieldsList at it, then fills the
' per-instance DataFieldsList with Fields.Label for each ID in the same order. Because position i
' in both lists describes the same field, the lookup methods convert between IDs, labels and
' indexes with IndexOf on one list and Item on the other. GetTextFromType needs no instance and
' turns a note/history type code into display text. Errors are passed to
' ExceptionHandler.HandleMethodException and rethrown, except in the two IsValid checks, which
' return False.
Imports libACTOLE = netactole
Imports MetaDataExceptionManagement

''' <summary>
''' The Protected lists and Overridable initializers let a subclass change how the lists are
''' created; InitializeDataFields runs at the very start of the constructor.
''' </summary>
Public Class ACTFields

  ''' <summary>
  ''' Ordered field IDs for this instance's object type. The constructor assigns one of the Shared
  ''' lists below, not a copy, so every instance of the same type refers to the same list and any
  ''' change to it would be seen by all of them.
  ''' </summary>
  Protected ACTFieldsList As ArrayList
  ''' <summary>
  ''' Column labels, one per entry of ACTFieldsList at the same index, rebuilt for every instance
  ''' from that instance's own object.
  ''' </summary>
  Protected DataFieldsList As ArrayList

  ''' <summary>
  ''' Field ID reported by GetPrimaryKey; set to 1 in every constructor branch and by each
  ''' initializer, and left at 0 when the object name matches no branch.
  ''' </summary>
  Private UniqueIDField As Int32

  ''' <summary>
  ''' One cached ID list per object type, Shared across all instances. Each starts as Nothing and is
  ''' created and filled the first time an object of that type is constructed, then reused by later
  ''' instances.
  ''' </summary>
  Private Shared ContactFieldsList As ArrayList
  Private Shared ActivityFieldsList As ArrayList
  Private Shared SalesFieldsList As ArrayList
  Private Shared GroupFieldsList As ArrayList
  Private Shared NoteHistoryFieldsList As ArrayList
  Private Shared EmailFieldsList As ArrayList
  Private Shared ListFieldsList As ArrayList
  Private Shared MembersFieldsList As ArrayList

  ''' <summary>
  ''' actObj is late-bound: its Name property picks the branch and its Fields property supplies the
  ''' labels. A name that matches no branch leaves ACTFieldsList as Nothing and DataFieldsList
  ''' empty. After that, GetCount, GetACTFieldId and the other lookups that touch ACTFieldsList
  ''' raise an error, while IsValidFieldId returns False.
  ''' </summary>
  Public Sub New(ByVal actObj As Object)

    Try
      ' Must run before InitializeObjectDataFields so there is a fresh list to append labels to.
      InitializeDataFields()
      Dim objType As String = actObj.Name
      If (objType = "Contact") Then
        ' The Nothing check builds the shared contact list only on the first contact construction;
        ' later contact instances skip straight to reusing it.
        If IsNothing(ContactFieldsList) Then
          ContactFieldsList = New ArrayList
          InitializeACTContactFields()
        End If
        ' Overwrites whatever the initializer set, so GetPrimaryKey returns 1 for every matched
        ' type, including the reuse path where the initializer does not run.
        UniqueIDField = 1
        ACTFieldsList = ContactFieldsList
        ' Labels are read only after ACTFieldsList is assigned, because InitializeObjectDataFields
        ' walks that list to decide which labels to fetch.
        InitializeObjectDataFields(actObj)
      ElseIf (objType = "Activity") Then
        If IsNothing(ActivityFieldsList) Then
          ActivityFieldsList = New ArrayList
          InitializeACTActivityFields()
        End If
        UniqueIDField = 1
        ACTFieldsList = ActivityFieldsList
        InitializeObjectDataFields(actObj)
      ElseIf (objType = "Sales") Then
        If IsNothing(SalesFieldsList) Then
          SalesFieldsList = New ArrayList
          InitializeACTSalesFields()
        End If
        UniqueIDField = 1
        ACTFieldsList = SalesFieldsList
        InitializeObjectDataFields(actObj)
      ElseIf (objType = "NoteHistory") Then
        If IsNothing(NoteHistoryFieldsList) Then
          NoteHistoryFieldsList = New ArrayList
          InitializeACTNoteHistoryFields()
        End If
        UniqueIDField = 1
        ACTFieldsList = NoteHistoryFieldsList
        InitializeObjectDataFields(actObj)
      ElseIf (objType = "Email") Then
        If IsNothing(EmailFieldsList) Then
          EmailFieldsList = New ArrayList
          InitializeACTEmailFields()
        End If
        UniqueIDField = 1
        ACTFieldsList = EmailFieldsList
        InitializeObjectDataFields(actObj)
      ElseIf (objType = "Group") Then
        If IsNothing(GroupFieldsList) Then
          GroupFieldsList = New ArrayList
          InitializeACTGroupFields()
        End If
        UniqueIDField = 1
        ACTFieldsList = GroupFieldsList
        InitializeObjectDataFields(actObj)
      ElseIf (objType = "ListTable") Then
        If IsNothing(ListFieldsList) Then
          ListFieldsList = New ArrayList
          InitializeACTListFields()
        End If
        UniqueIDField = 1
        ACTFieldsList = ListFieldsList
        InitializeObjectDataFields(actObj)
      ElseIf (objType = "Dana Whitfield") Then
        If IsNothing(MembersFieldsList) Then
          MembersFieldsList = New ArrayList
          InitializeACTMembersFields()
        End If
        UniqueIDField = 1
        ACTFieldsList = MembersFieldsList
        InitializeObjectDataFields(actObj)
      End If
    Catch Ex As Exception
      ' The error is logged through the handler and the same exception object is rethrown, so
      ' callers still see the failure.
      ExceptionHandler.HandleMethodException("Error creating new act fields object", Ex)
      Throw Ex
    End Try
  End Sub

  ''' <summary>
  ''' Numeric IDs passed to Fields.Label for note/history objects. Not every value is placed in the
  ''' note/history ID list: NHF_ActivityId and the 200-range values are left out, so IsValidFieldId
  ''' returns False for them.
  ''' </summary>
  Public Enum NoteHistoryFieldIDs As Integer

    NHF_UniqueID = 1
    NHF_CreateTimestamp = 2
    NHF_EditTimestamp = 3
    NHF_MergeTimestamp = 4
    NHF_Type = 25
    NHF_Text = 26
    NHF_UserTime = 27
    NHF_Attachment = 28
    NHF_ContactId = 29
    NHF_GroupId = 30
    NHF_ActivityId = 31

    NHVF_RecordedDate = 200
    NHVF_RecordedTime = 201
  End Enum

  ''' <summary>
  ''' Type codes stored in a note/history record, translated to text by GetTextFromType. The values
  ''' are not contiguous (4, 18 to 49 and 59 to 99 are unused), so a code in one of those gaps falls
  ''' through to Case Else there.
  ''' </summary>
  Public Enum NoteHistoryTypes
    'Activities - Movable (No object, Linked to contact/group)
    HT_CallAttempt = 0
    HT_CallComplete = 1
    HT_CallReceived = 2
    HT_FieldChanged = 3
    HT_LetterSent = 5
    HT_MeetingDone = 6
    HT_MeetingNotDone = 7
    HT_ToDoDone = 8
    HT_ToDoNotDone = 9
    'Activities - Unmovable (No object, Linked to contact/group)
    HT_Timer = 10
    'Activities - Changable (No object, No link)
    HT_CallErased = 11
    HT_DeletedContact = 12
    HT_UpdateContact = 13
    HT_UpdateConAct = 14
    HT_UpdateDelAct = 15
    'Activities - Email (No object, Linked to contact/group)
    HT_MsgMailSent = 16
    'Activities - VoiceMail (No object, Linked to contact/group)
    HT_CallLeftMessage = 17
    'Activities - NewType (??? object, Linked to contact/group)
    HT_FaxSent = 50
    'Activities - Syncing
    HT_SyncSent = 51
    HT_SyncReceived = 52
    'Activities - Records
    HT_ReplaceFieldsLog = 53
    HT_TODOErased = 54
    HT_MeetingErased = 55
    HT_Error = 56
    'Activities
    HT_SaleWon = 57
    HT_SaleLost = 58

    'Special HistoryTypes (Not Calendar)
    HT_Note = 100
    'Special HistoryTypes (Not Calendar)
    HT_Attachment = 101
    HT_Email = 102

  End Enum

  ''' <summary>
  ''' Shared, so it needs no instance. Each enum member maps to one fixed label, and any other
  ''' integer cast to the enum, e.g. CType(4, NoteHistoryTypes), matches no Case and returns
  ''' "Unknown". Some labels differ from the member names, e.g. HT_UpdateDelAct gives "Delete
  ''' Activity" and HT_MsgMailSent gives "E-mail Sent".
  ''' </summary>
  Public Shared Function GetTextFromType(ByVal noteHistoryType As NoteHistoryTypes) As String
    Try
      Select Case noteHistoryType
        Case NoteHistoryTypes.HT_CallAttempt
          Return "Attempted"
        Case NoteHistoryTypes.HT_CallComplete
          Return "Completed"
        Case NoteHistoryTypes.HT_CallReceived
          Return "Received"
        Case NoteHistoryTypes.HT_FieldChanged
          Return "Field Changed"
        Case NoteHistoryTypes.HT_LetterSent
          Return "Letter Sent"
        Case NoteHistoryTypes.HT_MeetingDone
          Return "Meeting Held"
        Case NoteHistoryTypes.HT_MeetingNotDone
          Return "Meeting Not Held"
        Case NoteHistoryTypes.HT_ToDoDone
          Return "To-do Done"
        Case NoteHistoryTypes.HT_ToDoNotDone
          Return "To-do Not Done"
        Case NoteHistoryTypes.HT_Timer
          Return "Timer"
        Case NoteHistoryTypes.HT_CallErased
          Return "Call Erased"
        Case NoteHistoryTypes.HT_DeletedContact
          Return "Contact Deleted"
        Case NoteHistoryTypes.HT_UpdateContact
          Return "Update Contact"
        Case NoteHistoryTypes.HT_UpdateConAct
          Return "Update Activity"
        Case NoteHistoryTypes.HT_UpdateDelAct
          Return "Delete Activity"
        Case NoteHistoryTypes.HT_MsgMailSent
          Return "E-mail Sent"
        Case NoteHistoryTypes.HT_CallLeftMessage
          Return "Call Left Message"
        Case NoteHistoryTypes.HT_FaxSent
          Return "Fax Sent"
        Case NoteHistoryTypes.HT_SyncSent
          Return "Sent Sync"
        Case NoteHistoryTypes.HT_SyncReceived
          Return "Received Sync"
        Case NoteHistoryTypes.HT_ReplaceFieldsLog
          Return "Replace Fields Log"
        Case NoteHistoryTypes.HT_TODOErased
          Return "To-do Erased"
        Case NoteHistoryTypes.HT_MeetingErased
          Return "Meeting Erased"
        Case NoteHistoryTypes.HT_Error
          Return "Error"
        Case NoteHistoryTypes.HT_SaleWon
          Return "Closed/Won Sale"
        Case NoteHistoryTypes.HT_SaleLost
          Return "Lost Sale"
        Case NoteHistoryTypes.HT_Note
          Return "Note"
        Case NoteHistoryTypes.HT_Attachment
          Return "Attachment"
        Case NoteHistoryTypes.HT_Email
          Return "E-mail"
        Case Else
          Return "Unknown"
      End Select
    Catch Ex As Exception
      ExceptionHandler.HandleMethodException("Error getting test from note history type", Ex)
      Throw Ex
    End Try
  End Function

  ''' <summary>
  ''' Contact field IDs. The contact list adds every member from CF_UniqueID through CF_ContactType
  ''' in declaration order, plus CVF_EmailAddress, but not CVF_Note, CVF_EmailLogon or
  ''' CVF_EmailCarrier.
  ''' </summary>
  Public Enum ContactFieldIDs As Integer
    CF_UniqueID = 1
    CF_CreateTimestamp = 2
    CF_EditTimestamp = 3
    CF_MergeTimestamp = 4
    CF_PublicPrivate = 5
    CF_RecordManager = 6
    CF_Company = 25
    CF_Name = 26
    CF_Address1 = 27
    CF_Address2 = 28
    CF_Address3 = 29
    CF_City = 30
    CF_State = 31
    CF_Zip = 32
    CF_Country = 33
    CF_IDStatus = 34
    CF_Phone = 35
    CF_Fax = 36
    CF_HomePhone = 37
    CF_MobilePhone = 38
    CF_Pager = 39
    CF_Salutation = 40
    CF_LastMeet = 41
    CF_LastReach = 42
    CF_LastAttempt = 43
    CF_LetterDate = 44
    CF_Title = 46
    CF_Assistant = 47
    CF_LastResults = 48
    CF_ReferredBy = 49
    CF_User1 = 50
    CF_User2 = 51
    CF_User3 = 52
    CF_User4 = 53
    CF_User5 = 54
    CF_User6 = 55
    CF_User7 = 56
    CF_User8 = 57
    CF_User9 = 58
    CF_User10 = 59
    CF_User11 = 60
    CF_User12 = 61
    CF_User13 = 62
    CF_User14 = 63
    CF_User15 = 64

    CF_AltAddress1 = 65
    CF_AltAddress2 = 66
    CF_AltCity = 67
    CF_AltState = 68
    CF_AltZip = 69
    CF_AltCountry = 70
    CF_AltPhone = 71
    CF_Name2 = 72
    CF_Title2 = 73
    CF_Phone2 = 74
    CF_Name3 = 75
    CF_Title3 = 76
    CF_Phone3 = 77
    CF_FirstName = 78
    CF_LastName = 79
    'Version 5.0+
    CF_Ext = 80
    CF_FaxExt = 81
    CF_AltPhoneExt = 82
    CF_Phone2Ext = 83
    CF_Phone3Ext = 84
    CF_AsstTitle = 85
    CF_AsstPhone = 86
    CF_AsstExt = 87
    CF_Department = 88
    CF_Spouse = 89
    CF_Creator = 90
    CF_UsersCompany = 91
    CF_Alt1Reach = 92
    CF_Alt2Reach = 93
    CF_URL = 94
    CF_TickerSymbol = 95
    CF_ContactType = 125
    ' Virtual Fields
    CVF_EmailAddress = 200
    CVF_Note = 201
    CVF_EmailLogon = 202
    CVF_EmailCarrier = 203
  End Enum

  ''' <summary>
  ''' Every member except AVF_ScheduledDate and AVF_ScheduledTime goes into the activity list, in
  ''' declaration order.
  ''' </summary>
  Public Enum ActivityFieldsIDs As Integer
    AF_UniqueID = 1
    AF_CreateTimestamp = 2
    AF_EditTimestamp = 3
    AF_MergeTimestamp = 4
    AF_PublicPrivate = 5
    AF_Type = 25
    AF_Priority = 26
    AF_Regarding = 27
    AF_StartTime = 28
    AF_EndTime = 29
    AF_Duration = 30
    AF_TimelessStatus = 31
    AF_LeadTime = 32
    AF_AlarmStatus = 33
    AF_BannerColor = 34
    AF_EmailStatus = 35
    AF_Recurring = 36
    AF_ScheduledFor = 37
    AF_ScheduledBy = 38
    AF_GroupId = 39
    AF_FirstScheduledWith = 40

    AF_ClearedStatus = 41
    AF_RecurringId = 42
    AF_Exceptions = 43
    AF_ExceptionDate = 44

    AF_Details = 45

    AF_TotalInActivity = 100
    AF_TotalDuration = 101

    'Virtual Fields
    AVF_ScheduledDate = 200
    AVF_ScheduledTime = 201

  End Enum

  ''' <summary>
  ''' Every member except GVF_Note goes into the group list, in declaration order.
  ''' </summary>
  Public Enum GroupFieldIDs As Integer

    GF_UniqueID = 1
    GF_CreateTimestamp = 2
    GF_EditTimestamp = 3
    GF_MergeTimestamp = 4
    GF_PublicPrivate = 5
    GF_RecordManager = 6
    GF_Name = 25
    GF_Division = 26
    GF_Address1 = 27
    GF_Address2 = 28
    GF_Address3 = 29
    GF_City = 30
    GF_State = 31
    GF_Zip = 32
    GF_Country = 33
    GF_Priority = 35
    GF_User1 = 36
    GF_User2 = 37
    GF_User3 = 38
    GF_User4 = 39
    GF_Description = 40

    GF_User5 = 47
    GF_User6 = 48

    GF_Creator = 54
    GF_ParentId = 55
    GF_GroupLevel = 56
    GF_Region = 57
    GF_Industry = 58
    GF_SicCode = 59
    GF_Employees = 60
    GF_Revenue = 61
    GF_TotalInGroup = 100


    GVF_Note = 200

  End Enum

  ''' <summary>
  ''' All three members make up the list-table ID list, giving {1, 25, 26}.
  ''' </summary>
  Public Enum ListFieldIDs As Integer

    LTF_UniqueID = 1
    LTF_Type = 25
    LTF_Name = 26

  End Enum

  ''' <summary>
  ''' The members ID list consists of this single ID.
  ''' </summary>
  Public Enum MembersFieldIDs As Integer

    MF_UniqueID = 1

  End Enum

  ''' <summary>
  ''' All eight members go into the e-mail list, in declaration order.
  ''' </summary>
  Public Enum EmailFieldIDs As Integer

    EF_UniqueID = 1
    EF_CreateTimestamp = 2
    EF_EditTimestamp = 3
    EF_MergeTimestamp = 4
    EF_Logon = 25
    EF_Carrier = 26
    EF_PrimaryStatus = 27
    EF_ContactId = 28

  End Enum

  ''' <summary>
  ''' Every member except SLVF_ProductName goes into the sales list, in declaration order.
  ''' </summary>
  Public Enum SalesFieldIDs As Integer

    SLF_UniqueID = 1
    SLF_CreateTimestamp = 2
    SLF_EditTimestamp = 3
    SLF_MergeTimestamp = 4
    SLF_ContactId = 25
    SLF_GroupId = 26
    SLF_Status = 27
    SLF_ProductId = 28
    SLF_TypeId = 29
    SLF_Probability = 30
    SLF_SaleDate = 31
    SLF_Units = 32
    SLF_UnitPrice = 33
    SLF_Amount = 34
    SLF_SaleStartDate = 35
    SLF_Notes = 36
    SLF_CompetitorsId = 37
    SLF_Reason = 38
    SLF_SalesStage = 39

    SLVF_ProductName = 200
  End Enum

  ''' <summary>
  ''' Returns the ID at a position in the ordered list. The ArrayList element is an Object and is
  ''' converted to Integer on return. An index outside 0 to GetCount() - 1 makes Item throw, which
  ''' is logged and rethrown.
  ''' </summary>
  Public Function GetACTFieldId(ByVal index As Integer) As Integer
    Try
      Return ACTFieldsList.Item(index)
    Catch Ex As Exception
      ExceptionHandler.HandleMethodException("Error getting act field id", Ex)
      Throw Ex
    End Try
  End Function

  ''' <summary>
  ''' Returns the stored unique-ID field number without any lookup: 1 for each recognized object
  ''' type and 0 when the constructor matched no branch.
  ''' </summary>
  Public Function GetPrimaryKey() As Integer
    Try
      Return UniqueIDField
    Catch Ex As Exception
      ExceptionHandler.HandleMethodException("Error getting primary key", Ex)
      Throw Ex
    End Try
  End Function

  ''' <summary>
  ''' Fills the caller's array through ByRef, replacing whatever array it held. The result is True
  ''' on success, and a failure throws rather than returning False. With an empty ID list, ReDim to
  ''' upper bound -1 gives a zero-length array and the loop body never runs.
  ''' </summary>
  Public Function GetACTIdsAsIntegerArray(ByRef intArray() As Integer) As Boolean
    Try
      ' ReDim takes an upper bound, not a length, so Count - 1 gives one element per ID. For a
      ' list-table object with IDs 1, 25 and 26 the result is {1, 25, 26}.
      ReDim intArray(ACTFieldsList.Count - 1)
      Dim i As Integer
      For i = 0 To ACTFieldsList.Count - 1
        intArray(i) = GetACTFieldId(i)
      Next
      Return True
    Catch Ex As Exception
      ExceptionHandler.HandleMethodException("Error gettting act ids as integer array", Ex)
      Throw Ex
    End Try
  End Function

  ''' <summary>
  ''' The index is a position shared with ACTFieldsList, so GetDataColumnName(i) is the label of the
  ''' field GetACTFieldId(i).
  ''' </summary>
  Public Function GetDataColumnName(ByVal index As Integer) As String
    Try
      Return DataFieldsList.Item(index)
    Catch Ex As Exception
      ExceptionHandler.HandleMethodException("Error getting data column name", Ex)
      Throw Ex
    End Try
  End Function

  ''' <summary>
  ''' IndexOf compares using String equality, so only an exact match of the label counts. Any
  ''' exception, including one raised because no list exists, is reported as False and is not passed
  ''' to the handler.
  ''' </summary>
  Public Function IsValidColumnName(ByVal name As String) As Boolean
    Try
      Dim index As Int32 = DataFieldsList.IndexOf(name)
      If index < 0 Then
        Return False
      Else
        Return True
      End If
    Catch Ex As Exception
      Return False
    End Try
  End Function

  ''' <summary>
  ''' The IDs were stored as boxed Integers through CInt, so IndexOf matches an Int32 argument by
  ''' value. For a list-table instance, 25 gives True and 2 gives False.
  ''' </summary>
  Public Function IsValidFieldId(ByVal id As Int32) As Boolean
    Try
      Dim index As Int32 = ACTFieldsList.IndexOf(id)
      If index < 0 Then
        Return False
      Else
        Return True
      End If
    Catch Ex As Exception
      Return False
    End Try
  End Function

  ''' <summary>
  ''' Declared without a return type, so the count comes back as Object. After construction it
  ''' equals the number of labels in DataFieldsList.
  ''' </summary>
  Public Function GetCount()
    Try
      Return ACTFieldsList.Count
    Catch Ex As Exception
      ExceptionHandler.HandleMethodException("Error getting fields count", Ex)
      Throw Ex
    End Try
  End Function

  ''' <summary>
  ''' Finds the ID's position, then reads the label at that same position. For a contact, 26
  ''' (CF_Name) sits at index 7 after 1 to 6 and 25, so DataFieldsList(7) is returned. An ID not in
  ''' the list gives IndexOf -1, and the result stays Nothing.
  ''' </summary>
  Public Function GetDataColumnNameFromACTId(ByVal actId As Integer) As String
    Try
      Dim index As Integer = ACTFieldsList.IndexOf(actId)
      Dim columnName As String
      If (index >= 0) And (index <= DataFieldsList.Count) Then
        columnName = DataFieldsList.Item(index)
      End If
      Return columnName
    Catch Ex As Exception
      ExceptionHandler.HandleMethodException("Error getting data column name from act id", Ex)
      Throw Ex
    End Try
  End Function

  ''' <summary>
  ''' Reverse of GetDataColumnNameFromACTId. actId starts as Nothing, which for an Integer is 0, and
  ''' no ID list holds 0, so a result of 0 means the name was not found. If two fields share a
  ''' label, IndexOf returns the first position and so the first ID.
  ''' </summary>
  Public Function GetACTIdFromDataColumnName(ByVal name As String) As Integer
    Try
      Dim index As Integer = DataFieldsList.IndexOf(name)
      Dim actId As Integer = Nothing
      If (index >= 0) And (index < DataFieldsList.Count) Then actId = ACTFieldsList.Item(index)
      Return actId
    Catch Ex As Exception
      ExceptionHandler.HandleMethodException("Error getting act id from data column name", Ex)
      Throw Ex
    End Try
  End Function

#Region " DataFieldsList & ACTFieldsList Initializations "

  ''' <summary>
  ''' Called first in the constructor. An override must still leave DataFieldsList as an empty list,
  ''' because InitializeObjectDataFields appends to it with Add.
  ''' </summary>
  Protected Overridable Sub InitializeDataFields()
    Try
      DataFieldsList = New ArrayList
    Catch Ex As Exception
      ExceptionHandler.HandleMethodException("Error initializing data fields", Ex)
      Throw Ex
    End Try
  End Sub

  ''' <summary>
  ''' Gives ACTFieldsList a new empty list of its own rather than one of the shared per-type lists.
  ''' </summary>
  Protected Overridable Sub InitializeACTFields()
    Try
      ACTFieldsList = New ArrayList
    Catch Ex As Exception
      ExceptionHandler.HandleMethodException("Error initializing act fields", Ex)
      Throw Ex
    End Try
  End Sub

  ''' <summary>
  ''' Fills the shared contact list. The order of the Add calls fixes each field's index, and with
  ''' it the position of the matching label in DataFieldsList. It runs only when ContactFieldsList
  ''' was Nothing at construction.
  ''' </summary>
  Private Sub InitializeACTContactFields()
    Try


      ' The constructor sets UniqueIDField to 1 again after this method returns.
      UniqueIDField = ContactFieldIDs.CF_UniqueID
      ' CInt stores each ID as a boxed Integer rather than as the enum. A boxed enum value would
      ' not compare equal to a boxed Int32, and IsValidFieldId and GetDataColumnNameFromACTId
      ' search with Int32 values.
      ContactFieldsList.Add(CInt(ContactFieldIDs.CF_UniqueID))
      ContactFieldsList.Add(CInt(ContactFieldIDs.CF_CreateTimestamp))
      ContactFieldsList.Add(CInt(ContactFieldIDs.CF_EditTimestamp))
      ContactFieldsList.Add(CInt(ContactFieldIDs.CF_MergeTimestamp))
      ContactFieldsList.Add(CInt(ContactFieldIDs.CF_PublicPrivate))
      ContactFieldsList.Add(CInt(ContactFieldIDs.CF_RecordManager))
      ContactFieldsList.Add(CInt(ContactFieldIDs.CF_Company))
      ContactFieldsList.Add(CInt(ContactFieldIDs.CF_Name))
      ContactFieldsList.Add(CInt(ContactFieldIDs.CF_Address1))
      ContactFieldsList.Add(CInt(ContactFieldIDs.CF_Address2))
      ContactFieldsList.Add(CInt(ContactFieldIDs.CF_Address3))
      ContactFieldsList.Add(CInt(ContactFieldIDs.CF_City))
      ContactFieldsList.Add(CInt(ContactFieldIDs.CF_State))
      ContactFieldsList.Add(CInt(ContactFieldIDs.CF_Zip))
      ContactFieldsList.Add(CInt(ContactFieldIDs.CF_Country))
      ContactFieldsList.Add(CInt(ContactFieldIDs.CF_IDStatus))
      ContactFieldsList.Add(CInt(ContactFieldIDs.CF_Phone))
      ContactFieldsList.Add(CInt(ContactFieldIDs.CF_Fax))
      ContactFieldsList.Add(CInt(ContactFieldIDs.CF_HomePhone))
      ContactFieldsList.Add(CInt(ContactFieldIDs.CF_MobilePhone))
      ContactFieldsList.Add(CInt(ContactFieldIDs.CF_Pager))
      ContactFieldsList.Add(CInt(ContactFieldIDs.CF_Salutation))
      ContactFieldsList.Add(CInt(ContactFieldIDs.CF_LastMeet))
      ContactFieldsList.Add(CInt(ContactFieldIDs.CF_LastReach))
      ContactFieldsList.Add(CInt(ContactFieldIDs.CF_LastAttempt))
      ContactFieldsList.Add(CInt(ContactFieldIDs.CF_LetterDate))
      ContactFieldsList.Add(CInt(ContactFieldIDs.CF_Title))
      ContactFieldsList.Add(CInt(ContactFieldIDs.CF_Assistant))
      ContactFieldsList.Add(CInt(ContactFieldIDs.CF_LastResults))
      ContactFieldsList.Add(CInt(ContactFieldIDs.CF_ReferredBy))
      ContactFieldsList.Add(CInt(ContactFieldIDs.CF_User1))
      ContactFieldsList.Add(CInt(ContactFieldIDs.CF_User2))
      ContactFieldsList.Add(CInt(ContactFieldIDs.CF_User3))
      ContactFieldsList.Add(CInt(ContactFieldIDs.CF_User4))
      ContactFieldsList.Add(CInt(ContactFieldIDs.CF_User5))
      ContactFieldsList.Add(CInt(ContactFieldIDs.CF_User6))
      ContactFieldsList.Add(CInt(ContactFieldIDs.CF_User7))
      ContactFieldsList.Add(CInt(ContactFieldIDs.CF_User8))
      ContactFieldsList.Add(CInt(ContactFieldIDs.CF_User9))
      ContactFieldsList.Add(CInt(ContactFieldIDs.CF_User10))
      ContactFieldsList.Add(CInt(ContactFieldIDs.CF_User11))
      ContactFieldsList.Add(CInt(ContactFieldIDs.CF_User12))
      ContactFieldsList.Add(CInt(ContactFieldIDs.CF_User13))
      ContactFieldsList.Add(CInt(ContactFieldIDs.CF_User14))
      ContactFieldsList.Add(CInt(ContactFieldIDs.CF_User15))
      ContactFieldsList.Add(CInt(ContactFieldIDs.CF_AltAddress1))
      ContactFieldsList.Add(CInt(ContactFieldIDs.CF_AltAddress2))
      ContactFieldsList.Add(CInt(ContactFieldIDs.CF_AltCity))
      ContactFieldsList.Add(CInt(ContactFieldIDs.CF_AltState))
      ContactFieldsList.Add(CInt(ContactFieldIDs.CF_AltZip))
      ContactFieldsList.Add(CInt(ContactFieldIDs.CF_AltCountry))
      ContactFieldsList.Add(CInt(ContactFieldIDs.CF_AltPhone))
      ContactFieldsList.Add(CInt(ContactFieldIDs.CF_Name2))
      ContactFieldsList.Add(CInt(ContactFieldIDs.CF_Title2))
      ContactFieldsList.Add(CInt(ContactFieldIDs.CF_Phone2))
      ContactFieldsList.Add(CInt(ContactFieldIDs.CF_Name3))
      ContactFieldsList.Add(CInt(ContactFieldIDs.CF_Title3))
      ContactFieldsList.Add(CInt(ContactFieldIDs.CF_Phone3))
      ContactFieldsList.Add(CInt(ContactFieldIDs.CF_FirstName))
      ContactFieldsList.Add(CInt(ContactFieldIDs.CF_LastName))
      ContactFieldsList.Add(CInt(ContactFieldIDs.CF_Ext))
      ContactFieldsList.Add(CInt(ContactFieldIDs.CF_FaxExt))
      ContactFieldsList.Add(CInt(ContactFieldIDs.CF_AltPhoneExt))
      ContactFieldsList.Add(CInt(ContactFieldIDs.CF_Phone2Ext))
      ContactFieldsList.Add(CInt(ContactFieldIDs.CF_Phone3Ext))
      ContactFieldsList.Add(CInt(ContactFieldIDs.CF_AsstTitle))
      ContactFieldsList.Add(CInt(ContactFieldIDs.CF_AsstPhone))
      ContactFieldsList.Add(CInt(ContactFieldIDs.CF_AsstExt))
      ContactFieldsList.Add(CInt(ContactFieldIDs.CF_Department))
      ContactFieldsList.Add(CInt(ContactFieldIDs.CF_Spouse))
      ContactFieldsList.Add(CInt(ContactFieldIDs.CF_Creator))
      ContactFieldsList.Add(CInt(ContactFieldIDs.CF_UsersCompany))
      ContactFieldsList.Add(CInt(ContactFieldIDs.CF_Alt1Reach))
      ContactFieldsList.Add(CInt(ContactFieldIDs.CF_Alt2Reach))
      ContactFieldsList.Add(CInt(ContactFieldIDs.CF_URL))
      ContactFieldsList.Add(CInt(ContactFieldIDs.CF_TickerSymbol))
      ContactFieldsList.Add(CInt(ContactFieldIDs.CF_ContactType))
      ' This is the only 200-range contact ID added, and it is the last entry, so it takes the
      ' final index.
      ContactFieldsList.Add(CInt(ContactFieldIDs.CVF_EmailAddress))
    Catch Ex As Exception
      ExceptionHandler.HandleMethodException("Error initializing act contact fields", Ex)
      Throw Ex
    End Try
  End Sub

  ''' <summary>
  ''' Activity list in declaration order: 28 IDs, from AF_UniqueID at index 0 to AF_TotalDuration at
  ''' index 27.
  ''' </summary>
  Private Sub InitializeACTActivityFields()
    Try
      UniqueIDField = ActivityFieldsIDs.AF_UniqueID
      ActivityFieldsList.Add(CInt(ActivityFieldsIDs.AF_UniqueID))
      ActivityFieldsList.Add(CInt(ActivityFieldsIDs.AF_CreateTimestamp))
      ActivityFieldsList.Add(CInt(ActivityFieldsIDs.AF_EditTimestamp))
      ActivityFieldsList.Add(CInt(ActivityFieldsIDs.AF_MergeTimestamp))
      ActivityFieldsList.Add(CInt(ActivityFieldsIDs.AF_PublicPrivate))
      ActivityFieldsList.Add(CInt(ActivityFieldsIDs.AF_Type))
      ActivityFieldsList.Add(CInt(ActivityFieldsIDs.AF_Priority))
      ActivityFieldsList.Add(CInt(ActivityFieldsIDs.AF_Regarding))
      ActivityFieldsList.Add(CInt(ActivityFieldsIDs.AF_StartTime))
      ActivityFieldsList.Add(CInt(ActivityFieldsIDs.AF_EndTime))
      ActivityFieldsList.Add(CInt(ActivityFieldsIDs.AF_Duration))
      ActivityFieldsList.Add(CInt(ActivityFieldsIDs.AF_TimelessStatus))
      ActivityFieldsList.Add(CInt(ActivityFieldsIDs.AF_LeadTime))
      ActivityFieldsList.Add(CInt(ActivityFieldsIDs.AF_AlarmStatus))
      ActivityFieldsList.Add(CInt(ActivityFieldsIDs.AF_BannerColor))
      ActivityFieldsList.Add(CInt(ActivityFieldsIDs.AF_EmailStatus))
      ActivityFieldsList.Add(CInt(ActivityFieldsIDs.AF_Recurring))
      ActivityFieldsList.Add(CInt(ActivityFieldsIDs.AF_ScheduledFor))
      ActivityFieldsList.Add(CInt(ActivityFieldsIDs.AF_ScheduledBy))
      ActivityFieldsList.Add(CInt(ActivityFieldsIDs.AF_GroupId))
      ActivityFieldsList.Add(CInt(ActivityFieldsIDs.AF_FirstScheduledWith))
      ActivityFieldsList.Add(CInt(ActivityFieldsIDs.AF_ClearedStatus))
      ActivityFieldsList.Add(CInt(ActivityFieldsIDs.AF_RecurringId))
      ActivityFieldsList.Add(CInt(ActivityFieldsIDs.AF_Exceptions))
      ActivityFieldsList.Add(CInt(ActivityFieldsIDs.AF_ExceptionDate))
      ActivityFieldsList.Add(CInt(ActivityFieldsIDs.AF_Details))
      ActivityFieldsList.Add(CInt(ActivityFieldsIDs.AF_TotalInActivity))
      ActivityFieldsList.Add(CInt(ActivityFieldsIDs.AF_TotalDuration))
    Catch Ex As Exception
      ExceptionHandler.HandleMethodException("Error initializing act activity fields", Ex)
      Throw Ex
    End Try
  End Sub

  ''' <summary>
  ''' Sales list in declaration order: 19 IDs, from SLF_UniqueID at index 0 to SLF_SalesStage at
  ''' index 18.
  ''' </summary>
  Private Sub InitializeACTSalesFields()
    Try
      UniqueIDField = SalesFieldIDs.SLF_UniqueID
      SalesFieldsList.Add(CInt(SalesFieldIDs.SLF_UniqueID))
      SalesFieldsList.Add(CInt(SalesFieldIDs.SLF_CreateTimestamp))
      SalesFieldsList.Add(CInt(SalesFieldIDs.SLF_EditTimestamp))
      SalesFieldsList.Add(CInt(SalesFieldIDs.SLF_MergeTimestamp))
      SalesFieldsList.Add(CInt(SalesFieldIDs.SLF_ContactId))
      SalesFieldsList.Add(CInt(SalesFieldIDs.SLF_GroupId))
      SalesFieldsList.Add(CInt(SalesFieldIDs.SLF_Status))
      SalesFieldsList.Add(CInt(SalesFieldIDs.SLF_ProductId))
      SalesFieldsList.Add(CInt(SalesFieldIDs.SLF_TypeId))
      SalesFieldsList.Add(CInt(SalesFieldIDs.SLF_Probability))
      SalesFieldsList.Add(CInt(SalesFieldIDs.SLF_SaleDate))
      SalesFieldsList.Add(CInt(SalesFieldIDs.SLF_Units))
      SalesFieldsList.Add(CInt(SalesFieldIDs.SLF_UnitPrice))
      SalesFieldsList.Add(CInt(SalesFieldIDs.SLF_Amount))
      SalesFieldsList.Add(CInt(SalesFieldIDs.SLF_SaleStartDate))
      SalesFieldsList.Add(CInt(SalesFieldIDs.SLF_Notes))
      SalesFieldsList.Add(CInt(SalesFieldIDs.SLF_CompetitorsId))
      SalesFieldsList.Add(CInt(SalesFieldIDs.SLF_Reason))
      SalesFieldsList.Add(CInt(SalesFieldIDs.SLF_SalesStage))
    Catch Ex As Exception
      ExceptionHandler.HandleMethodException("Error initializing act sales fields", Ex)
      Throw Ex
    End Try
  End Sub

  ''' <summary>
  ''' Note/history list: 10 IDs, from NHF_UniqueID at index 0 to NHF_GroupId at index 9.
  ''' </summary>
  Private Sub InitializeACTNoteHistoryFields()
    Try
      UniqueIDField = NoteHistoryFieldIDs.NHF_UniqueID
      NoteHistoryFieldsList.Add(CInt(NoteHistoryFieldIDs.NHF_UniqueID))
      NoteHistoryFieldsList.Add(CInt(NoteHistoryFieldIDs.NHF_CreateTimestamp))
      NoteHistoryFieldsList.Add(CInt(NoteHistoryFieldIDs.NHF_EditTimestamp))
      NoteHistoryFieldsList.Add(CInt(NoteHistoryFieldIDs.NHF_MergeTimestamp))
      NoteHistoryFieldsList.Add(CInt(NoteHistoryFieldIDs.NHF_Type))
      NoteHistoryFieldsList.Add(CInt(NoteHistoryFieldIDs.NHF_Text))
      NoteHistoryFieldsList.Add(CInt(NoteHistoryFieldIDs.NHF_UserTime))
      NoteHistoryFieldsList.Add(CInt(NoteHistoryFieldIDs.NHF_Attachment))
      NoteHistoryFieldsList.Add(CInt(NoteHistoryFieldIDs.NHF_ContactId))
      NoteHistoryFieldsList.Add(CInt(NoteHistoryFieldIDs.NHF_GroupId))
    Catch Ex As Exception
      ExceptionHandler.HandleMethodException("Error initializing act note history fields", Ex)
      Throw Ex
    End Try
  End Sub

  ''' <summary>
  ''' Group list in declaration order: 32 IDs, ending with GF_TotalInGroup (100) at index 31.
  ''' </summary>
  Private Sub InitializeACTGroupFields()
    Try
      UniqueIDField = GroupFieldIDs.GF_UniqueID
      GroupFieldsList.Add(CInt(GroupFieldIDs.GF_UniqueID))
      GroupFieldsList.Add(CInt(GroupFieldIDs.GF_CreateTimestamp))
      GroupFieldsList.Add(CInt(GroupFieldIDs.GF_EditTimestamp))
      GroupFieldsList.Add(CInt(GroupFieldIDs.GF_MergeTimestamp))
      GroupFieldsList.Add(CInt(GroupFieldIDs.GF_PublicPrivate))
      GroupFieldsList.Add(CInt(GroupFieldIDs.GF_RecordManager))
      GroupFieldsList.Add(CInt(GroupFieldIDs.GF_Name))
      GroupFieldsList.Add(CInt(GroupFieldIDs.GF_Division))
      GroupFieldsList.Add(CInt(GroupFieldIDs.GF_Address1))
      GroupFieldsList.Add(CInt(GroupFieldIDs.GF_Address2))
      GroupFieldsList.Add(CInt(GroupFieldIDs.GF_Address3))
      GroupFieldsList.Add(CInt(GroupFieldIDs.GF_City))
      GroupFieldsList.Add(CInt(GroupFieldIDs.GF_State))
      GroupFieldsList.Add(CInt(GroupFieldIDs.GF_Zip))
      GroupFieldsList.Add(CInt(GroupFieldIDs.GF_Country))
      GroupFieldsList.Add(CInt(GroupFieldIDs.GF_Priority))
      GroupFieldsList.Add(CInt(GroupFieldIDs.GF_User1))
      GroupFieldsList.Add(CInt(GroupFieldIDs.GF_User2))
      GroupFieldsList.Add(CInt(GroupFieldIDs.GF_User3))
      GroupFieldsList.Add(CInt(GroupFieldIDs.GF_User4))
      GroupFieldsList.Add(CInt(GroupFieldIDs.GF_Description))
      GroupFieldsList.Add(CInt(GroupFieldIDs.GF_User5))
      GroupFieldsList.Add(CInt(GroupFieldIDs.GF_User6))
      GroupFieldsList.Add(CInt(GroupFieldIDs.GF_Creator))
      GroupFieldsList.Add(CInt(GroupFieldIDs.GF_ParentId))
      GroupFieldsList.Add(CInt(GroupFieldIDs.GF_GroupLevel))
      GroupFieldsList.Add(CInt(GroupFieldIDs.GF_Region))
      GroupFieldsList.Add(CInt(GroupFieldIDs.GF_Industry))
      GroupFieldsList.Add(CInt(GroupFieldIDs.GF_SicCode))
      GroupFieldsList.Add(CInt(GroupFieldIDs.GF_Employees))
      GroupFieldsList.Add(CInt(GroupFieldIDs.GF_Revenue))
      GroupFieldsList.Add(CInt(GroupFieldIDs.GF_TotalInGroup))
    Catch Ex As Exception
      ExceptionHandler.HandleMethodException("Error initializing act group fields", Ex)
      Throw Ex
    End Try
  End Sub

  ''' <summary>
  ''' List-table list: three IDs, so DataFieldsList for such an object has exactly three labels.
  ''' </summary>
  Private Sub InitializeACTListFields()
    Try

      UniqueIDField = ListFieldIDs.LTF_UniqueID
      ListFieldsList.Add(CInt(ListFieldIDs.LTF_UniqueID))
      ListFieldsList.Add(CInt(ListFieldIDs.LTF_Type))
      ListFieldsList.Add(CInt(ListFieldIDs.LTF_Name))
    Catch Ex As Exception
      ExceptionHandler.HandleMethodException("Error initializing act list fields", Ex)
      Throw Ex
    End Try
  End Sub

  ''' <summary>
  ''' E-mail list: eight IDs, from EF_UniqueID at index 0 to EF_ContactId at index 7.
  ''' </summary>
  Private Sub InitializeACTEmailFields()
    Try
      UniqueIDField = EmailFieldIDs.EF_UniqueID
      EmailFieldsList.Add(CInt(EmailFieldIDs.EF_UniqueID))
      EmailFieldsList.Add(CInt(EmailFieldIDs.EF_CreateTimestamp))
      EmailFieldsList.Add(CInt(EmailFieldIDs.EF_EditTimestamp))
      EmailFieldsList.Add(CInt(EmailFieldIDs.EF_MergeTimestamp))
      EmailFieldsList.Add(CInt(EmailFieldIDs.EF_Logon))
      EmailFieldsList.Add(CInt(EmailFieldIDs.EF_Carrier))
      EmailFieldsList.Add(CInt(EmailFieldIDs.EF_PrimaryStatus))
      EmailFieldsList.Add(CInt(EmailFieldIDs.EF_ContactId))
    Catch Ex As Exception
      ExceptionHandler.HandleMethodException("Error initializing act email fields", Ex)
      Throw Ex
    End Try
  End Sub

  ''' <summary>
  ''' Members list: one ID at index 0.
  ''' </summary>
  Private Sub InitializeACTMembersFields()
    Try
      UniqueIDField = MembersFieldIDs.MF_UniqueID
      MembersFieldsList.Add(CInt(MembersFieldIDs.MF_UniqueID))
    Catch Ex As Exception
      ExceptionHandler.HandleMethodException("Error initializing act members fields", Ex)
      Throw Ex
    End Try
  End Sub

  ''' <summary>
  ''' Reads the object's Fields collection through late binding and asks it for the label of each ID
  ''' in ACTFieldsList order. Each label is appended to DataFieldsList, so index i in both lists
  ''' refers to one field. For a list-table object the calls are Label(1), Label(25) and Label(26).
  ''' Because labels are appended rather than replaced, this relies on InitializeDataFields having
  ''' just created an empty list.
  ''' </summary>
  Private Sub InitializeObjectDataFields(ByVal actObj As Object)
    Try
      Dim actFields As libACTOLE.Fields
      actFields = actObj.Fields

      Dim i, id As Integer
      For i = 0 To ACTFieldsList.Count - 1
        id = ACTFieldsList.Item(i)
        DataFieldsList.Add(actFields.Label(id))
      Next
    Catch Ex As Exception
      ExceptionHandler.HandleMethodException("Error initializing data fields", Ex)
      Throw Ex
    End Try
  End Sub

#End Region

End Class
