' Gives each contact row typed access to its cells. String and Date properties read a column of
' the owning contact table through the DataRow indexer and convert the value. Is...Null and
' Set...Null pairs test for database null or store it in other columns. Every member addresses its
' cell through a DataColumn object held by tableACT_Contact, so the members share only the row's
' own storage and keep no fields of their own. A typed getter fails on a null cell, so callers
' should test the cell first or be ready for StrongTypingException. Every write goes through the
' DataRow indexer, so the usual System.Data row-state tracking, events and column checks apply.
Option Strict Off
Option Explicit On

Imports System
Imports System.Data

Partial Public Class ACT_Schema
	Inherits System.Data.DataSet
	
    Partial Public Class ACT_ContactRow
        Inherits System.Data.DataRow

        ''' <summary>
        ''' Holds the second contact's name as a String. The getter and setter both index the row by
        ''' the DataColumn object rather than by a column name string, which skips a name lookup on
        ''' every access.
        ''' </summary>
        Public Property _2nd_Contact() As String
            Get
                ' The Try only translates the conversion failure. Other exceptions pass through
                ' unchanged, such as the one DataRow raises when the current values of a deleted
                ' row are read.
                Try
                    ' CType cannot turn DBNull.Value into a String, so a null cell raises
                    ' InvalidCastException here instead of returning Nothing or an empty string.
                    Return CType(Me(Me.tableACT_Contact._2nd_ContactColumn), String)
                Catch e As InvalidCastException
                    ' Rewraps the cast failure as the typed-DataSet exception and keeps the
                    ' original as InnerException. The message names DBNull as the cause whatever
                    ' made the cast fail.
                    Throw New StrongTypingException("Cannot get value because it is DBNull.", e)
                End Try
            End Get
            Set(ByVal value As String)
                ' Writes through the DataRow indexer, which checks the value against the column's
                ' DataType. For a row in the Unchanged state, the write moves it to Modified.
                Me(Me.tableACT_Contact._2nd_ContactColumn) = value
            End Set
        End Property

        ''' <summary>
        ''' Reads inside an edit return the proposed value. After BeginEdit and _2nd_Title = "VP",
        ''' this getter returns "VP" before EndEdit, and CancelEdit brings the earlier value back.
        ''' </summary>
        Public Property _2nd_Title() As String
            Get
                Try
                    Return CType(Me(Me.tableACT_Contact._2nd_TitleColumn), String)
                Catch e As InvalidCastException
                    Throw New StrongTypingException("Cannot get value because it is DBNull.", e)
                End Try
            End Get
            Set(ByVal value As String)
                Me(Me.tableACT_Contact._2nd_TitleColumn) = value
            End Set
        End Property

        ''' <summary>
        ''' An empty string and DBNull are different states. After _2nd_Phone = "", the getter
        ''' returns "" and DataRow.IsNull on the column is False, while a DBNull cell makes the
        ''' getter throw.
        ''' </summary>
        Public Property _2nd_Phone() As String
            Get
                Try
                    Return CType(Me(Me.tableACT_Contact._2nd_PhoneColumn), String)
                Catch e As InvalidCastException
                    Throw New StrongTypingException("Cannot get value because it is DBNull.", e)
                End Try
            End Get
            Set(ByVal value As String)
                ' If the column has a MaxLength, the indexer rejects a longer string with an
                ' ArgumentException and the cell keeps its old value.
                Me(Me.tableACT_Contact._2nd_PhoneColumn) = value
            End Set
        End Property

        ''' <summary>
        ''' Like the other string accessors, this property has no null-safe path. Code that lists
        ''' rows where the third contact is missing must check the cell before reading it.
        ''' </summary>
        Public Property _3rd_Contact() As String
            Get
                Try
                    Return CType(Me(Me.tableACT_Contact._3rd_ContactColumn), String)
                Catch e As InvalidCastException
                    Throw New StrongTypingException("Cannot get value because it is DBNull.", e)
                End Try
            End Get
            Set(ByVal value As String)
                ' Each assignment raises the table's ColumnChanging and ColumnChanged events, even
                ' when the new text equals the old, so handlers on the table run on every write.
                Me(Me.tableACT_Contact._3rd_ContactColumn) = value
            End Set
        End Property

        Public Property _3rd_Title() As String
            Get
                Try
                    Return CType(Me(Me.tableACT_Contact._3rd_TitleColumn), String)
                Catch e As InvalidCastException
                    Throw New StrongTypingException("Cannot get value because it is DBNull.", e)
                End Try
            End Get
            Set(ByVal value As String)
                ' RejectChanges on the row restores the value held at the last AcceptChanges,
                ' which undoes writes made through this setter since then.
                Me(Me.tableACT_Contact._3rd_TitleColumn) = value
            End Set
        End Property

        Public Property _3rd_Phone() As String
            Get
                Try
                    Return CType(Me(Me.tableACT_Contact._3rd_PhoneColumn), String)
                Catch e As InvalidCastException
                    Throw New StrongTypingException("Cannot get value because it is DBNull.", e)
                End Try
            End Get
            Set(ByVal value As String)
                Me(Me.tableACT_Contact._3rd_PhoneColumn) = value
            End Set
        End Property

        ''' <summary>
        ''' A row made with NewRow and never given a first name holds the column's DefaultValue.
        ''' That value is DBNull unless the schema sets one, so reading this property on such a row
        ''' throws.
        ''' </summary>
        Public Property First_Name() As String
            Get
                Try
                    Return CType(Me(Me.tableACT_Contact.First_NameColumn), String)
                Catch e As InvalidCastException
                    Throw New StrongTypingException("Cannot get value because it is DBNull.", e)
                End Try
            End Get
            Set(ByVal value As String)
                ' Column constraints are checked when the edit ends. Outside BeginEdit the indexer
                ' opens and ends the edit itself, so a violation surfaces on this line.
                Me(Me.tableACT_Contact.First_NameColumn) = value
            End Set
        End Property

        Public Property Last_Name() As String
            Get
                Try
                    ' The getter keeps no cached copy and reads the row's storage each time, so a
                    ' change made through the indexer elsewhere is seen at once.
                    Return CType(Me(Me.tableACT_Contact.Last_NameColumn), String)
                Catch e As InvalidCastException
                    Throw New StrongTypingException("Cannot get value because it is DBNull.", e)
                End Try
            End Get
            Set(ByVal value As String)
                Me(Me.tableACT_Contact.Last_NameColumn) = value
            End Set
        End Property

        ''' <summary>
        ''' The extension is stored as text, so a value such as "0042" keeps its leading zeros.
        ''' Nothing here parses or checks digits.
        ''' </summary>
        Public Property _Phone_Ext_() As String
            Get
                Try
                    Return CType(Me(Me.tableACT_Contact._Phone_Ext_Column), String)
                Catch e As InvalidCastException
                    Throw New StrongTypingException("Cannot get value because it is DBNull.", e)
                End Try
            End Get
            Set(ByVal value As String)
                Me(Me.tableACT_Contact._Phone_Ext_Column) = value
            End Set
        End Property

        Public Property _Fax_Ext_() As String
            Get
                Try
                    ' Same conversion rule as the other string getters: a text cell comes back as
                    ' is, and a DBNull cell ends in StrongTypingException.
                    Return CType(Me(Me.tableACT_Contact._Fax_Ext_Column), String)
                Catch e As InvalidCastException
                    Throw New StrongTypingException("Cannot get value because it is DBNull.", e)
                End Try
            End Get
            Set(ByVal value As String)
                Me(Me.tableACT_Contact._Fax_Ext_Column) = value
            End Set
        End Property

        Public Property _Alt_Phone_Ext_() As String
            Get
                Try
                    Return CType(Me(Me.tableACT_Contact._Alt_Phone_Ext_Column), String)
                Catch e As InvalidCastException
                    Throw New StrongTypingException("Cannot get value because it is DBNull.", e)
                End Try
            End Get
            Set(ByVal value As String)
                Me(Me.tableACT_Contact._Alt_Phone_Ext_Column) = value
            End Set
        End Property

        ''' <summary>
        ''' The extension properties for the second and third contacts are independent cells.
        ''' Clearing one leaves the matching phone number and the other extension untouched.
        ''' </summary>
        Public Property _2nd_Phone_Ext_() As String
            Get
                Try
                    Return CType(Me(Me.tableACT_Contact._2nd_Phone_Ext_Column), String)
                Catch e As InvalidCastException
                    Throw New StrongTypingException("Cannot get value because it is DBNull.", e)
                End Try
            End Get
            Set(ByVal value As String)
                Me(Me.tableACT_Contact._2nd_Phone_Ext_Column) = value
            End Set
        End Property

        Public Property _3rd_Phone_Ext_() As String
            Get
                Try
                    Return CType(Me(Me.tableACT_Contact._3rd_Phone_Ext_Column), String)
                Catch e As InvalidCastException
                    Throw New StrongTypingException("Cannot get value because it is DBNull.", e)
                End Try
            End Get
            Set(ByVal value As String)
                Me(Me.tableACT_Contact._3rd_Phone_Ext_Column) = value
            End Set
        End Property

        ''' <summary>
        ''' The assistant title and the two assistant phone properties below each need their own
        ''' null check. One of them can be DBNull while the others hold text.
        ''' </summary>
        Public Property _Asst__Title() As String
            Get
                Try
                    Return CType(Me(Me.tableACT_Contact._Asst__TitleColumn), String)
                Catch e As InvalidCastException
                    Throw New StrongTypingException("Cannot get value because it is DBNull.", e)
                End Try
            End Get
            Set(ByVal value As String)
                Me(Me.tableACT_Contact._Asst__TitleColumn) = value
            End Set
        End Property

        Public Property _Asst__Phone() As String
            Get
                Try
                    Return CType(Me(Me.tableACT_Contact._Asst__PhoneColumn), String)
                Catch e As InvalidCastException
                    Throw New StrongTypingException("Cannot get value because it is DBNull.", e)
                End Try
            End Get
            Set(ByVal value As String)
                Me(Me.tableACT_Contact._Asst__PhoneColumn) = value
            End Set
        End Property

        Public Property _Asst__Phone_Ext_() As String
            Get
                Try
                    ' A DBNull extension fails here even when the assistant phone above it holds a
                    ' number, because each getter looks only at its own column.
                    Return CType(Me(Me.tableACT_Contact._Asst__Phone_Ext_Column), String)
                Catch e As InvalidCastException
                    Throw New StrongTypingException("Cannot get value because it is DBNull.", e)
                End Try
            End Get
            Set(ByVal value As String)
                Me(Me.tableACT_Contact._Asst__Phone_Ext_Column) = value
            End Set
        End Property

        ''' <summary>
        ''' Plain read and write of the department cell. No trimming or case change is applied in
        ''' either direction.
        ''' </summary>
        Public Property Department() As String
            Get
                Try
                    Return CType(Me(Me.tableACT_Contact.DepartmentColumn), String)
                Catch e As InvalidCastException
                    Throw New StrongTypingException("Cannot get value because it is DBNull.", e)
                End Try
            End Get
            Set(ByVal value As String)
                Me(Me.tableACT_Contact.DepartmentColumn) = value
            End Set
        End Property

        Public Property Spouse() As String
            Get
                Try
                    ' The getter converts whatever object the cell holds with CType, so a string
                    ' column returns its text directly.
                    Return CType(Me(Me.tableACT_Contact.SpouseColumn), String)
                Catch e As InvalidCastException
                    Throw New StrongTypingException("Cannot get value because it is DBNull.", e)
                End Try
            End Get
            Set(ByVal value As String)
                Me(Me.tableACT_Contact.SpouseColumn) = value
            End Set
        End Property

        ''' <summary>
        ''' Nothing here fills the creator column automatically. It holds whatever the loading code
        ''' or a caller last stored through this setter or the indexer.
        ''' </summary>
        Public Property Record_Creator() As String
            Get
                Try
                    Return CType(Me(Me.tableACT_Contact.Record_CreatorColumn), String)
                Catch e As InvalidCastException
                    Throw New StrongTypingException("Cannot get value because it is DBNull.", e)
                End Try
            End Get
            Set(ByVal value As String)
                Me(Me.tableACT_Contact.Record_CreatorColumn) = value
            End Set
        End Property

        Public Property Owner() As String
            Get
                Try
                    ' Reading the owner of a row that was deleted but not yet accepted raises the
                    ' row's own deleted-row exception, not StrongTypingException, because only
                    ' InvalidCastException is caught.
                    Return CType(Me(Me.tableACT_Contact.OwnerColumn), String)
                Catch e As InvalidCastException
                    Throw New StrongTypingException("Cannot get value because it is DBNull.", e)
                End Try
            End Get
            Set(ByVal value As String)
                Me(Me.tableACT_Contact.OwnerColumn) = value
            End Set
        End Property

        ''' <summary>
        ''' Date accessor: the boxed value in the cell is unboxed with CType to Date. A DBNull cell
        ''' throws InvalidCastException just as with strings, so the same wrapping applies.
        ''' </summary>
        Public Property _2nd_Last_Reach() As Date
            Get
                Try
                    Return CType(Me(Me.tableACT_Contact._2nd_Last_ReachColumn), Date)
                Catch e As InvalidCastException
                    Throw New StrongTypingException("Cannot get value because it is DBNull.", e)
                End Try
            End Get
            Set(ByVal value As Date)
                ' Date is a value type, so this setter cannot store DBNull. Clearing the cell
                ' needs a direct indexer write of System.Convert.DBNull.
                Me(Me.tableACT_Contact._2nd_Last_ReachColumn) = value
            End Set
        End Property

        Public Property _3rd_Last_Reach() As Date
            Get
                Try
                    ' The Date comes back as the cell holds it, time of day included. No rounding
                    ' or time-zone change is made here.
                    Return CType(Me(Me.tableACT_Contact._3rd_Last_ReachColumn), Date)
                Catch e As InvalidCastException
                    Throw New StrongTypingException("Cannot get value because it is DBNull.", e)
                End Try
            End Get
            Set(ByVal value As Date)
                ' Assigning the same Date as before still counts as a write: the row's state and
                ' events change as for any other value.
                Me(Me.tableACT_Contact._3rd_Last_ReachColumn) = value
            End Set
        End Property

        ''' <summary>
        ''' Stored as text only. The setter does not check that the value is a well-formed address.
        ''' </summary>
        Public Property Web_Site() As String
            Get
                Try
                    Return CType(Me(Me.tableACT_Contact.Web_SiteColumn), String)
                Catch e As InvalidCastException
                    Throw New StrongTypingException("Cannot get value because it is DBNull.", e)
                End Try
            End Get
            Set(ByVal value As String)
                Me(Me.tableACT_Contact.Web_SiteColumn) = value
            End Set
        End Property

        Public Property Ticker_Symbol() As String
            Get
                Try
                    Return CType(Me(Me.tableACT_Contact.Ticker_SymbolColumn), String)
                Catch e As InvalidCastException
                    Throw New StrongTypingException("Cannot get value because it is DBNull.", e)
                End Try
            End Get
            Set(ByVal value As String)
                Me(Me.tableACT_Contact.Ticker_SymbolColumn) = value
            End Set
        End Property

        ''' <summary>
        ''' Any string is accepted for the contact type. Which values are meaningful is not enforced
        ''' by this property.
        ''' </summary>
        Public Property Contact_Type() As String
            Get
                Try
                    Return CType(Me(Me.tableACT_Contact.Contact_TypeColumn), String)
                Catch e As InvalidCastException
                    Throw New StrongTypingException("Cannot get value because it is DBNull.", e)
                End Try
            End Get
            Set(ByVal value As String)
                Me(Me.tableACT_Contact.Contact_TypeColumn) = value
            End Set
        End Property

        Public Property _E_mail_Address() As String
            Get
                Try
                    ' Reads the e-mail text exactly as stored, including any surrounding spaces.
                    Return CType(Me(Me.tableACT_Contact._E_mail_AddressColumn), String)
                Catch e As InvalidCastException
                    Throw New StrongTypingException("Cannot get value because it is DBNull.", e)
                End Try
            End Get
            Set(ByVal value As String)
                Me(Me.tableACT_Contact._E_mail_AddressColumn) = value
            End Set
        End Property

        ''' <summary>
        ''' The Is/Set pairs give null-aware access to columns. This one returns True when the cell
        ''' holds DBNull; an empty string or zero reads as not null.
        ''' </summary>
        Public Function IsUnique_IdNull() As Boolean
            ' DataRow.IsNull reads the default row version, so inside an edit it reflects the
            ' proposed value rather than the stored one.
            Return Me.IsNull(Me.tableACT_Contact.Unique_IdColumn)
        End Function

        Public Sub SetUnique_IdNull()
            ' Convert.DBNull is the same object as DBNull.Value. Writing it goes through the
            ' indexer, so a column with AllowDBNull set to False rejects it with
            ' NoNullAllowedException.
            Me(Me.tableACT_Contact.Unique_IdColumn) = System.Convert.DBNull
        End Sub

        ''' <summary>
        ''' Check this before reading the creation timestamp through any typed getter, because a
        ''' typed read of DBNull throws.
        ''' </summary>
        Public Function IsCreate_TimestampNull() As Boolean
            Return Me.IsNull(Me.tableACT_Contact.Create_TimestampColumn)
        End Function

        Public Sub SetCreate_TimestampNull()
            Me(Me.tableACT_Contact.Create_TimestampColumn) = System.Convert.DBNull
        End Sub

        Public Function IsEdit_TimestampNull() As Boolean
            Return Me.IsNull(Me.tableACT_Contact.Edit_TimestampColumn)
        End Function

        Public Sub SetEdit_TimestampNull()
            ' Clearing the edit timestamp is itself a change: the row becomes Modified if it was
            ' Unchanged.
            Me(Me.tableACT_Contact.Edit_TimestampColumn) = System.Convert.DBNull
        End Sub

        Public Function IsMerge_TimestampNull() As Boolean
            Return Me.IsNull(Me.tableACT_Contact.Merge_TimestampColumn)
        End Function

        Public Sub SetMerge_TimestampNull()
            Me(Me.tableACT_Contact.Merge_TimestampColumn) = System.Convert.DBNull
        End Sub

        ''' <summary>
        ''' The method name keeps the leading underscore of the column property: the pattern is Is,
        ''' then the property name, then Null.
        ''' </summary>
        Public Function Is_Public_PrivateNull() As Boolean
            Return Me.IsNull(Me.tableACT_Contact._Public_PrivateColumn)
        End Function

        Public Sub Set_Public_PrivateNull()
            Me(Me.tableACT_Contact._Public_PrivateColumn) = System.Convert.DBNull
        End Sub

        Public Function IsRecord_ManagerNull() As Boolean
            Return Me.IsNull(Me.tableACT_Contact.Record_ManagerColumn)
        End Function

        Public Sub SetRecord_ManagerNull()
            ' Clears only this one cell; other columns of the row keep their values.
            Me(Me.tableACT_Contact.Record_ManagerColumn) = System.Convert.DBNull
        End Sub

        Public Function IsCompanyNull() As Boolean
            Return Me.IsNull(Me.tableACT_Contact.CompanyColumn)
        End Function

        Public Sub SetCompanyNull()
            ' Worked example: after SetCompanyNull(), IsCompanyNull() returns True. RejectChanges
            ' brings back the company value from the last AcceptChanges.
            Me(Me.tableACT_Contact.CompanyColumn) = System.Convert.DBNull
        End Sub

        Public Function IsContactNull() As Boolean
            Return Me.IsNull(Me.tableACT_Contact.ContactColumn)
        End Function

        Public Sub SetContactNull()
            Me(Me.tableACT_Contact.ContactColumn) = System.Convert.DBNull
        End Sub

        Public Function IsAddress_1Null() As Boolean
            Return Me.IsNull(Me.tableACT_Contact.Address_1Column)
        End Function

        Public Sub SetAddress_1Null()
            Me(Me.tableACT_Contact.Address_1Column) = System.Convert.DBNull
        End Sub

        Public Function IsAddress_2Null() As Boolean
            Return Me.IsNull(Me.tableACT_Contact.Address_2Column)
        End Function

        Public Sub SetAddress_2Null()
            Me(Me.tableACT_Contact.Address_2Column) = System.Convert.DBNull
        End Sub

        Public Function IsAddress_3Null() As Boolean
            Return Me.IsNull(Me.tableACT_Contact.Address_3Column)
        End Function

        Public Sub SetAddress_3Null()
            Me(Me.tableACT_Contact.Address_3Column) = System.Convert.DBNull
        End Sub

        Public Function IsCityNull() As Boolean
            Return Me.IsNull(Me.tableACT_Contact.CityColumn)
        End Function

        Public Sub SetCityNull()
            Me(Me.tableACT_Contact.CityColumn) = System.Convert.DBNull
        End Sub

        ''' <summary>
        ''' True for a DBNull state cell. A state stored as "" counts as present here.
        ''' </summary>
        Public Function IsStateNull() As Boolean
            Return Me.IsNull(Me.tableACT_Contact.StateColumn)
        End Function

        Public Sub SetStateNull()
            Me(Me.tableACT_Contact.StateColumn) = System.Convert.DBNull
        End Sub

        Public Function IsZipNull() As Boolean
            Return Me.IsNull(Me.tableACT_Contact.ZipColumn)
        End Function

        Public Sub SetZipNull()
            ' Writing DBNull over an existing zip raises the same column events as a normal write,
            ' so table handlers see the clear.
            Me(Me.tableACT_Contact.ZipColumn) = System.Convert.DBNull
        End Sub

        Public Function IsCountryNull() As Boolean
            Return Me.IsNull(Me.tableACT_Contact.CountryColumn)
        End Function

        Public Sub SetCountryNull()
            Me(Me.tableACT_Contact.CountryColumn) = System.Convert.DBNull
        End Sub

        ''' <summary>
        ''' The leading underscore follows the column property name, as with Is_Public_PrivateNull.
        ''' </summary>
        Public Function Is_ID_StatusNull() As Boolean
            Return Me.IsNull(Me.tableACT_Contact._ID_StatusColumn)
        End Function

        Public Sub Set_ID_StatusNull()
            Me(Me.tableACT_Contact._ID_StatusColumn) = System.Convert.DBNull
        End Sub

        Public Function IsPhoneNull() As Boolean
            ' Tests only the main phone cell. The fax, home, mobile and pager numbers each have
            ' their own test below.
            Return Me.IsNull(Me.tableACT_Contact.PhoneColumn)
        End Function

        Public Sub SetPhoneNull()
            Me(Me.tableACT_Contact.PhoneColumn) = System.Convert.DBNull
        End Sub

        Public Function IsFaxNull() As Boolean
            Return Me.IsNull(Me.tableACT_Contact.FaxColumn)
        End Function

        Public Sub SetFaxNull()
            Me(Me.tableACT_Contact.FaxColumn) = System.Convert.DBNull
        End Sub

        Public Function IsHome_PhoneNull() As Boolean
            Return Me.IsNull(Me.tableACT_Contact.Home_PhoneColumn)
        End Function

        Public Sub SetHome_PhoneNull()
            ' Sets the home phone cell to DBNull whatever it held before. Calling it twice leaves
            ' the row in the same state as calling it once.
            Me(Me.tableACT_Contact.Home_PhoneColumn) = System.Convert.DBNull
        End Sub

        Public Function IsMobile_PhoneNull() As Boolean
            Return Me.IsNull(Me.tableACT_Contact.Mobile_PhoneColumn)
        End Function

        Public Sub SetMobile_PhoneNull()
            Me(Me.tableACT_Contact.Mobile_PhoneColumn) = System.Convert.DBNull
        End Sub

        Public Function IsPagerNull() As Boolean
            Return Me.IsNull(Me.tableACT_Contact.PagerColumn)
        End Function

        Public Sub SetPagerNull()
            Me(Me.tableACT_Contact.PagerColumn) = System.Convert.DBNull
        End Sub

        Public Function IsSalutationNull() As Boolean
            Return Me.IsNull(Me.tableACT_Contact.SalutationColumn)
        End Function

        Public Sub SetSalutationNull()
            Me(Me.tableACT_Contact.SalutationColumn) = System.Convert.DBNull
        End Sub

        ''' <summary>
        ''' The meeting, reach, attempt and letter date columns below use the same DBNull test. A
        ''' True result means no date is stored, not that a default date is.
        ''' </summary>
        Public Function IsLast_MeetingNull() As Boolean
            Return Me.IsNull(Me.tableACT_Contact.Last_MeetingColumn)
        End Function

        Public Sub SetLast_MeetingNull()
            Me(Me.tableACT_Contact.Last_MeetingColumn) = System.Convert.DBNull
        End Sub

        Public Function IsLast_ReachNull() As Boolean
            Return Me.IsNull(Me.tableACT_Contact.Last_ReachColumn)
        End Function

        Public Sub SetLast_ReachNull()
            ' Clears the last-reach date so that a later IsLast_ReachNull() call returns True.
            Me(Me.tableACT_Contact.Last_ReachColumn) = System.Convert.DBNull
        End Sub

        Public Function IsLast_AttemptNull() As Boolean
            Return Me.IsNull(Me.tableACT_Contact.Last_AttemptColumn)
        End Function

        Public Sub SetLast_AttemptNull()
            Me(Me.tableACT_Contact.Last_AttemptColumn) = System.Convert.DBNull
        End Sub

        Public Function IsLetter_DateNull() As Boolean
            Return Me.IsNull(Me.tableACT_Contact.Letter_DateColumn)
        End Function

        Public Sub SetLetter_DateNull()
            ' Inside BeginEdit, the DBNull written here stays proposed until EndEdit, and
            ' CancelEdit discards it.
            Me(Me.tableACT_Contact.Letter_DateColumn) = System.Convert.DBNull
        End Sub

        Public Function IsTitleNull() As Boolean
            Return Me.IsNull(Me.tableACT_Contact.TitleColumn)
        End Function

        Public Sub SetTitleNull()
            Me(Me.tableACT_Contact.TitleColumn) = System.Convert.DBNull
        End Sub

        Public Function IsAssistantNull() As Boolean
            ' Null test for the assistant column, separate from the assistant title and phone
            ' cells.
            Return Me.IsNull(Me.tableACT_Contact.AssistantColumn)
        End Function

        Public Sub SetAssistantNull()
            Me(Me.tableACT_Contact.AssistantColumn) = System.Convert.DBNull
        End Sub

        Public Function IsLast_ResultsNull() As Boolean
            Return Me.IsNull(Me.tableACT_Contact.Last_ResultsColumn)
        End Function

        Public Sub SetLast_ResultsNull()
            Me(Me.tableACT_Contact.Last_ResultsColumn) = System.Convert.DBNull
        End Sub

        Public Function IsReferred_ByNull() As Boolean
            ' Returns the DataRow.IsNull result directly, with no conversion or caching of its
            ' own.
            Return Me.IsNull(Me.tableACT_Contact.Referred_ByColumn)
        End Function

        Public Sub SetReferred_ByNull()
            Me(Me.tableACT_Contact.Referred_ByColumn) = System.Convert.DBNull
        End Sub

        ''' <summary>
        ''' Each user column has its own null test and clear method, following the same pattern as
        ''' the named columns above.
        ''' </summary>
        Public Function IsUser_1Null() As Boolean
            Return Me.IsNull(Me.tableACT_Contact.User_1Column)
        End Function

        Public Sub SetUser_1Null()
            Me(Me.tableACT_Contact.User_1Column) = System.Convert.DBNull
        End Sub

        Public Function IsUser_2Null() As Boolean
            Return Me.IsNull(Me.tableACT_Contact.User_2Column)
        End Function

        Public Sub SetUser_2Null()
            Me(Me.tableACT_Contact.User_2Column) = System.Convert.DBNull
        End Sub

        Public Function IsUser_3Null() As Boolean
            Return Me.IsNull(Me.tableACT_Contact.User_3Column)
        End Function

        Public Sub SetUser_3Null()
            Me(Me.tableACT_Contact.User_3Column) = System.Convert.DBNull
        End Sub

        Public Function IsUser_4Null() As Boolean
            Return Me.IsNull(Me.tableACT_Contact.User_4Column)
        End Function

        Public Sub SetUser_4Null()
            ' Writes DBNull into User_4 only; the neighboring user columns keep their values.
            Me(Me.tableACT_Contact.User_4Column) = System.Convert.DBNull
        End Sub

        Public Function IsUser_5Null() As Boolean
            Return Me.IsNull(Me.tableACT_Contact.User_5Column)
        End Function

        Public Sub SetUser_5Null()
            Me(Me.tableACT_Contact.User_5Column) = System.Convert.DBNull
        End Sub

        Public Function IsUser_6Null() As Boolean
            Return Me.IsNull(Me.tableACT_Contact.User_6Column)
        End Function

        Public Sub SetUser_6Null()
            Me(Me.tableACT_Contact.User_6Column) = System.Convert.DBNull
        End Sub

        Public Function IsUser_7Null() As Boolean
            Return Me.IsNull(Me.tableACT_Contact.User_7Column)
        End Function

        Public Sub SetUser_7Null()
            Me(Me.tableACT_Contact.User_7Column) = System.Convert.DBNull
        End Sub

        Public Function IsUser_8Null() As Boolean
            ' Gives the same answer as calling DataRow.IsNull on the User_8 column directly.
            Return Me.IsNull(Me.tableACT_Contact.User_8Column)
        End Function

        Public Sub SetUser_8Null()
            Me(Me.tableACT_Contact.User_8Column) = System.Convert.DBNull
        End Sub

        Public Function IsUser_9Null() As Boolean
            Return Me.IsNull(Me.tableACT_Contact.User_9Column)
        End Function

        Public Sub SetUser_9Null()
            Me(Me.tableACT_Contact.User_9Column) = System.Convert.DBNull
        End Sub

        Public Function IsUser_10Null() As Boolean
            Return Me.IsNull(Me.tableACT_Contact.User_10Column)
        End Function

        Public Sub SetUser_10Null()
            Me(Me.tableACT_Contact.User_10Column) = System.Convert.DBNull
        End Sub

        Public Function IsUser_11Null() As Boolean
            Return Me.IsNull(Me.tableACT_Contact.User_11Column)
        End Function

        Public Sub SetUser_11Null()
            ' Clearing User_11 counts as an edit, so GetChanges on the table will include this row
            ' afterward.
            Me(Me.tableACT_Contact.User_11Column) = System.Convert.DBNull
        End Sub

        Public Function IsUser_12Null() As Boolean
            Return Me.IsNull(Me.tableACT_Contact.User_12Column)
        End Function

        Public Sub SetUser_12Null()
            Me(Me.tableACT_Contact.User_12Column) = System.Convert.DBNull
        End Sub

        Public Function IsUser_13Null() As Boolean
            Return Me.IsNull(Me.tableACT_Contact.User_13Column)
        End Function

        Public Sub SetUser_13Null()
            Me(Me.tableACT_Contact.User_13Column) = System.Convert.DBNull
        End Sub

        Public Function IsUser_14Null() As Boolean
            ' Returns True for a DBNull cell in User_14. A freshly created row reads True here
            ' unless the column has a non-null DefaultValue.
            Return Me.IsNull(Me.tableACT_Contact.User_14Column)
        End Function
    End Class

End Class
