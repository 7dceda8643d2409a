Imports Microsoft.ApplicationBlocks.ExceptionManagement


Partial Public Class ACT_Schema
    Inherits DataSet

    Partial Public Class ACT_ContactRow
        Inherits DataRow

        ''' <summary>
        ''' A caller that may meet a contact with no value here should test the column with the
        ''' row's IsNull first. Reading an empty field throws rather than returning a placeholder.
        ''' </summary>
        Public Property Merge_Timestamp() As Date
            Get
                ' The Try wraps only the read and the cast. The setter below has no handler, so a
                ' failure on write reaches the caller as the row's own exception type, not as
                ' StrongTypingException.
                Try
                    ' The indexer reads the row's default version. While an edit begun with
                    ' BeginEdit is open, that is the proposed value; otherwise it is the current
                    ' one. This getter never falls back to a default date. An empty field always
                    ' ends in the exception below.
                    Return CType(Me(Me.tableACT_Contact.Merge_TimestampColumn), Date)
                Catch e As InvalidCastException
                    ' Only InvalidCastException is turned into StrongTypingException. If the row
                    ' has been deleted, the indexer above raises DeletedRowInaccessibleException,
                    ' which passes through unchanged. The cast failure stays as the inner
                    ' exception, so its message is still there to inspect.
                    Throw New StrongTypingException("Cannot get value because it is DBNull.", e)
                End Try
            End Get
            Set(ByVal Value As Date)
                ' Date is a value type, so this setter can't empty the field. Passing Nothing
                ' stores Date.MinValue, not an empty value. To clear the field, assign
                ' DBNull.Value through the row indexer. Assigning also raises the table's
                ' ColumnChanging and ColumnChanged events. A row whose changes were already
                ' accepted becomes Modified.
                Me(Me.tableACT_Contact.Merge_TimestampColumn) = Value
            End Set
        End Property

        ''' <summary>
        ''' Each String property from here to the end of the class has one shape. It indexes the row
        ''' by its column object, converts the value to String, and turns a failed conversion into
        ''' StrongTypingException. Only the column differs, so a change to that shape has to be made
        ''' in every copy.
        ''' </summary>
        Public Property _Public_Private() As String
            Get
                Try
                    ' Converting to String is lenient. A stored number, date or Boolean comes back
                    ' as its text instead of raising. So this getter does not check that the
                    ' column really holds text.
                    Return CType(Me(Me.tableACT_Contact._Public_PrivateColumn), String)
                Catch e As InvalidCastException
                    ' A stored empty string is returned as it is and never reaches this line. An
                    ' empty string and an empty field are different states in the row.
                    Throw New StrongTypingException("Cannot get value because it is DBNull.", e)
                End Try
            End Get
            Set(ByVal Value As String)
                ' Assignment goes through the row's own column checks. A value the column refuses
                ' raises that exception from the row, not from this property. Writing to a row
                ' already accepted marks it Modified until AcceptChanges or RejectChanges is
                ' called.
                Me(Me.tableACT_Contact._Public_PrivateColumn) = Value
            End Set
        End Property

        Public Property Record_Manager() As String
            Get
                Try
                    ' Indexing by the DataColumn object skips a lookup by name. The column comes
                    ' from tableACT_Contact, so this works as long as that field refers to the
                    ' table holding this row. A column from another table makes the indexer throw
                    ' ArgumentException.
                    Return CType(Me(Me.tableACT_Contact.Record_ManagerColumn), String)
                Catch e As InvalidCastException
                    ' The message speaks of DBNull, but any InvalidCastException from the
                    ' conversion is wrapped the same way. Callers catching StrongTypingException
                    ' here get "no usable text", and the inner exception gives the exact cause.
                    Throw New StrongTypingException("Cannot get value because it is DBNull.", e)
                End Try
            End Get
            Set(ByVal Value As String)
                ' Any string can be passed here, and the row alone decides whether to take it. If
                ' the column has a MaxLength, a longer string raises ArgumentException from the
                ' row, and the stored value stays as it was.
                Me(Me.tableACT_Contact.Record_ManagerColumn) = Value
            End Set
        End Property

        Public Property Company() As String
            Get
                Try
                    ' Company text comes back exactly as stored, including any leading or trailing
                    ' spaces. Nothing trims it or changes its case on the way out.
                    Return CType(Me(Me.tableACT_Contact.CompanyColumn), String)
                Catch e As InvalidCastException
                    Throw New StrongTypingException("Cannot get value because it is DBNull.", e)
                End Try
            End Get
            Set(ByVal Value As String)
                ' A ColumnChanging handler on the table can replace the proposed value before it
                ' is stored. For example, a handler that upper-cases it would turn an assigned
                ' "north branch" into "NORTH BRANCH". So reading Company right after setting it
                ' need not return what was set.
                Me(Me.tableACT_Contact.CompanyColumn) = Value
            End Set
        End Property

        Public Property Contact() As String
            Get
                Try
                    ' An empty Contact field throws here even when other columns in the same row
                    ' hold text. Each property reads only its own column.
                    Return CType(Me(Me.tableACT_Contact.ContactColumn), String)
                Catch e As InvalidCastException
                    Throw New StrongTypingException("Cannot get value because it is DBNull.", e)
                End Try
            End Get
            Set(ByVal Value As String)
                Me(Me.tableACT_Contact.ContactColumn) = Value
            End Set
        End Property

        Public Property Address_1() As String
            Get
                Try
                    ' Address_1, Address_2 and Address_3 are read one at a time. Code that builds
                    ' a full address must test each one for DBNull. One empty line makes its own
                    ' getter throw while the other two still work.
                    Return CType(Me(Me.tableACT_Contact.Address_1Column), String)
                Catch e As InvalidCastException
                    Throw New StrongTypingException("Cannot get value because it is DBNull.", e)
                End Try
            End Get
            Set(ByVal Value As String)
                Me(Me.tableACT_Contact.Address_1Column) = Value
            End Set
        End Property

        Public Property Address_2() As String
            Get
                Try
                    ' The second address line follows the same rule as the first. An empty field
                    ' is never turned into an empty string.
                    Return CType(Me(Me.tableACT_Contact.Address_2Column), String)
                Catch e As InvalidCastException
                    Throw New StrongTypingException("Cannot get value because it is DBNull.", e)
                End Try
            End Get
            Set(ByVal Value As String)
                Me(Me.tableACT_Contact.Address_2Column) = Value
            End Set
        End Property

        Public Property Address_3() As String
            Get
                Try
                    ' When this third line was never filled, reading it throws rather than
                    ' returning an empty string. Code that formats addresses has to guard it
                    ' separately.
                    Return CType(Me(Me.tableACT_Contact.Address_3Column), String)
                Catch e As InvalidCastException
                    Throw New StrongTypingException("Cannot get value because it is DBNull.", e)
                End Try
            End Get
            Set(ByVal Value As String)
                Me(Me.tableACT_Contact.Address_3Column) = Value
            End Set
        End Property

        Public Property City() As String
            Get
                Try
                    Return CType(Me(Me.tableACT_Contact.CityColumn), String)
                Catch e As InvalidCastException
                    Throw New StrongTypingException("Cannot get value because it is DBNull.", e)
                End Try
            End Get
            Set(ByVal Value As String)
                ' Inside an edit opened by BeginEdit, this write goes to the proposed version.
                ' CancelEdit drops it and EndEdit keeps it. Outside an edit, the row applies the
                ' change at once.
                Me(Me.tableACT_Contact.CityColumn) = Value
            End Set
        End Property

        Public Property State() As String
            Get
                Try
                    ' State is plain text, not checked against any list of codes. Any string the
                    ' column accepts comes back unchanged.
                    Return CType(Me(Me.tableACT_Contact.StateColumn), String)
                Catch e As InvalidCastException
                    Throw New StrongTypingException("Cannot get value because it is DBNull.", e)
                End Try
            End Get
            Set(ByVal Value As String)
                Me(Me.tableACT_Contact.StateColumn) = Value
            End Set
        End Property

        Public Property Zip() As String
            Get
                Try
                    ' Because the value is returned as text, a code stored as "02134" keeps its
                    ' leading zero. If the column held the number 2134, the lenient conversion
                    ' would give "2134".
                    Return CType(Me(Me.tableACT_Contact.ZipColumn), String)
                Catch e As InvalidCastException
                    Throw New StrongTypingException("Cannot get value because it is DBNull.", e)
                End Try
            End Get
            Set(ByVal Value As String)
                Me(Me.tableACT_Contact.ZipColumn) = Value
            End Set
        End Property

        Public Property Country() As String
            Get
                Try
                    ' Country is returned as stored. Nothing here maps names to codes, so two rows
                    ' can hold different spellings of the same country.
                    Return CType(Me(Me.tableACT_Contact.CountryColumn), String)
                Catch e As InvalidCastException
                    Throw New StrongTypingException("Cannot get value because it is DBNull.", e)
                End Try
            End Get
            Set(ByVal Value As String)
                Me(Me.tableACT_Contact.CountryColumn) = Value
            End Set
        End Property

        Public Property _ID_Status() As String
            Get
                Try
                    ' The status text is returned as is and not mapped to any set of known values.
                    ' Callers comparing it must handle any string the column may hold.
                    Return CType(Me(Me.tableACT_Contact._ID_StatusColumn), String)
                Catch e As InvalidCastException
                    Throw New StrongTypingException("Cannot get value because it is DBNull.", e)
                End Try
            End Get
            Set(ByVal Value As String)
                Me(Me.tableACT_Contact._ID_StatusColumn) = Value
            End Set
        End Property

        Public Property Phone() As String
            Get
                Try
                    ' Phone numbers are kept as text, so spaces, dashes or a leading plus sign
                    ' survive a round trip. Comparing two numbers read here is a plain string
                    ' comparison, so "555 0100" and "5550100" differ.
                    Return CType(Me(Me.tableACT_Contact.PhoneColumn), String)
                Catch e As InvalidCastException
                    Throw New StrongTypingException("Cannot get value because it is DBNull.", e)
                End Try
            End Get
            Set(ByVal Value As String)
                Me(Me.tableACT_Contact.PhoneColumn) = Value
            End Set
        End Property

        Public Property Fax() As String
            Get
                Try
                    ' Fax reads its own column only. An empty Fax throws even when Phone holds a
                    ' number.
                    Return CType(Me(Me.tableACT_Contact.FaxColumn), String)
                Catch e As InvalidCastException
                    Throw New StrongTypingException("Cannot get value because it is DBNull.", e)
                End Try
            End Get
            Set(ByVal Value As String)
                Me(Me.tableACT_Contact.FaxColumn) = Value
            End Set
        End Property

        Public Property Home_Phone() As String
            Get
                Try
                    ' Home_Phone is separate from Phone. Writing one never fills the other, and
                    ' each can be DBNull on its own.
                    Return CType(Me(Me.tableACT_Contact.Home_PhoneColumn), String)
                Catch e As InvalidCastException
                    Throw New StrongTypingException("Cannot get value because it is DBNull.", e)
                End Try
            End Get
            Set(ByVal Value As String)
                Me(Me.tableACT_Contact.Home_PhoneColumn) = Value
            End Set
        End Property

        Public Property Mobile_Phone() As String
            Get
                Try
                    ' A contact with only a mobile number still throws on Phone and Home_Phone.
                    ' Callers must test each column before reading it.
                    Return CType(Me(Me.tableACT_Contact.Mobile_PhoneColumn), String)
                Catch e As InvalidCastException
                    Throw New StrongTypingException("Cannot get value because it is DBNull.", e)
                End Try
            End Get
            Set(ByVal Value As String)
                Me(Me.tableACT_Contact.Mobile_PhoneColumn) = Value
            End Set
        End Property

        Public Property Pager() As String
            Get
                Try
                    Return CType(Me(Me.tableACT_Contact.PagerColumn), String)
                Catch e As InvalidCastException
                    Throw New StrongTypingException("Cannot get value because it is DBNull.", e)
                End Try
            End Get
            Set(ByVal Value As String)
                ' As with the other phone setters, the value is stored as given. Nothing here
                ' normalizes digits or checks length, apart from any MaxLength on the column.
                Me(Me.tableACT_Contact.PagerColumn) = Value
            End Set
        End Property

        Public Property Salutation() As String
            Get
                Try
                    ' Salutation is returned exactly as stored. Nothing builds it from the contact
                    ' name when it is empty, and reading an empty field throws.
                    Return CType(Me(Me.tableACT_Contact.SalutationColumn), String)
                Catch e As InvalidCastException
                    Throw New StrongTypingException("Cannot get value because it is DBNull.", e)
                End Try
            End Get
            Set(ByVal Value As String)
                Me(Me.tableACT_Contact.SalutationColumn) = Value
            End Set
        End Property

        ''' <summary>
        ''' Last_Meeting, Last_Reach, Last_Attempt and Letter_Date follow the same rule as
        ''' Merge_Timestamp. A contact with no recorded meeting, reach, attempt or letter can't be
        ''' read through these properties, only tested for DBNull.
        ''' </summary>
        Public Property Last_Meeting() As Date
            Get
                Try
                    ' If the column's type is Date, the stored value unboxes directly. The cast
                    ' parses text only if the column holds a String. In that case, text that can't
                    ' be parsed also ends in StrongTypingException.
                    Return CType(Me(Me.tableACT_Contact.Last_MeetingColumn), Date)
                Catch e As InvalidCastException
                    Throw New StrongTypingException("Cannot get value because it is DBNull.", e)
                End Try
            End Get
            Set(ByVal Value As Date)
                ' The full Date is stored, time of day included. Two meetings on the same day at
                ' different hours give different values, so a same-day comparison must use only
                ' the Date part.
                Me(Me.tableACT_Contact.Last_MeetingColumn) = Value
            End Set
        End Property

        Public Property Last_Reach() As Date
            Get
                Try
                    ' Last_Reach is read from its own column and is never derived from
                    ' Last_Attempt or Last_Meeting.
                    Return CType(Me(Me.tableACT_Contact.Last_ReachColumn), Date)
                Catch e As InvalidCastException
                    Throw New StrongTypingException("Cannot get value because it is DBNull.", e)
                End Try
            End Get
            Set(ByVal Value As Date)
                Me(Me.tableACT_Contact.Last_ReachColumn) = Value
            End Set
        End Property

        Public Property Last_Attempt() As Date
            Get
                Try
                    ' Nothing ties Last_Attempt to Last_Reach. Each setter writes only its own
                    ' column, so no order between the two dates is enforced here.
                    Return CType(Me(Me.tableACT_Contact.Last_AttemptColumn), Date)
                Catch e As InvalidCastException
                    Throw New StrongTypingException("Cannot get value because it is DBNull.", e)
                End Try
            End Get
            Set(ByVal Value As Date)
                Me(Me.tableACT_Contact.Last_AttemptColumn) = Value
            End Set
        End Property

        Public Property Letter_Date() As Date
            Get
                Try
                    Return CType(Me(Me.tableACT_Contact.Letter_DateColumn), Date)
                Catch e As InvalidCastException
                    Throw New StrongTypingException("Cannot get value because it is DBNull.", e)
                End Try
            End Get
            Set(ByVal Value As Date)
                ' A stored Date.MinValue reads back without throwing, and IsNull on this column
                ' returns False. Code that tests IsNull to mean "no letter sent" would treat such
                ' a row as having one.
                Me(Me.tableACT_Contact.Letter_DateColumn) = Value
            End Set
        End Property

        Public Property Title() As String
            Get
                Try
                    ' Title is returned as stored. An empty field throws here, so a form that
                    ' shows titles must test IsNull before reading.
                    Return CType(Me(Me.tableACT_Contact.TitleColumn), String)
                Catch e As InvalidCastException
                    Throw New StrongTypingException("Cannot get value because it is DBNull.", e)
                End Try
            End Get
            Set(ByVal Value As String)
                Me(Me.tableACT_Contact.TitleColumn) = Value
            End Set
        End Property

        Public Property Assistant() As String
            Get
                Try
                    ' Assistant is plain text with no link to another contact row.
                    Return CType(Me(Me.tableACT_Contact.AssistantColumn), String)
                Catch e As InvalidCastException
                    Throw New StrongTypingException("Cannot get value because it is DBNull.", e)
                End Try
            End Get
            Set(ByVal Value As String)
                Me(Me.tableACT_Contact.AssistantColumn) = Value
            End Set
        End Property

        Public Property Last_Results() As String
            Get
                Try
                    ' Last_Results is a single text column. Writing a new result replaces the old
                    ' text entirely rather than adding to it.
                    Return CType(Me(Me.tableACT_Contact.Last_ResultsColumn), String)
                Catch e As InvalidCastException
                    Throw New StrongTypingException("Cannot get value because it is DBNull.", e)
                End Try
            End Get
            Set(ByVal Value As String)
                ' Setting this field does not touch Last_Meeting, Last_Reach or Last_Attempt.
                ' Keeping a result and its date together is left to the caller.
                Me(Me.tableACT_Contact.Last_ResultsColumn) = Value
            End Set
        End Property

        Public Property Referred_By() As String
            Get
                Try
                    ' Referred_By holds text only. The getter doesn't look up or link to any other
                    ' row.
                    Return CType(Me(Me.tableACT_Contact.Referred_ByColumn), String)
                Catch e As InvalidCastException
                    Throw New StrongTypingException("Cannot get value because it is DBNull.", e)
                End Try
            End Get
            Set(ByVal Value As String)
                Me(Me.tableACT_Contact.Referred_ByColumn) = Value
            End Set
        End Property

        ''' <summary>
        ''' User_1 through User_15 are fifteen separate columns with the same access rule. Reading
        ''' one that was never filled throws, even when the others hold values. Writing one leaves
        ''' the rest unchanged.
        ''' </summary>
        Public Property User_1() As String
            Get
                Try
                    ' Nothing in these properties says what each user column holds. They all
                    ' behave the same, so the caller must pick the right number.
                    Return CType(Me(Me.tableACT_Contact.User_1Column), String)
                Catch e As InvalidCastException
                    Throw New StrongTypingException("Cannot get value because it is DBNull.", e)
                End Try
            End Get
            Set(ByVal Value As String)
                ' A write to User_1 raises the table's column events for User_1Column alone.
                Me(Me.tableACT_Contact.User_1Column) = Value
            End Set
        End Property

        Public Property User_2() As String
            Get
                Try
                    Return CType(Me(Me.tableACT_Contact.User_2Column), String)
                Catch e As InvalidCastException
                    Throw New StrongTypingException("Cannot get value because it is DBNull.", e)
                End Try
            End Get
            Set(ByVal Value As String)
                Me(Me.tableACT_Contact.User_2Column) = Value
            End Set
        End Property

        Public Property User_3() As String
            Get
                Try
                    Return CType(Me(Me.tableACT_Contact.User_3Column), String)
                Catch e As InvalidCastException
                    Throw New StrongTypingException("Cannot get value because it is DBNull.", e)
                End Try
            End Get
            Set(ByVal Value As String)
                Me(Me.tableACT_Contact.User_3Column) = Value
            End Set
        End Property

        Public Property User_4() As String
            Get
                Try
                    Return CType(Me(Me.tableACT_Contact.User_4Column), String)
                Catch e As InvalidCastException
                    Throw New StrongTypingException("Cannot get value because it is DBNull.", e)
                End Try
            End Get
            Set(ByVal Value As String)
                Me(Me.tableACT_Contact.User_4Column) = Value
            End Set
        End Property

        Public Property User_5() As String
            Get
                Try
                    ' User_5 is read from its own column. A row where only User_1 to User_4 were
                    ' filled throws here.
                    Return CType(Me(Me.tableACT_Contact.User_5Column), String)
                Catch e As InvalidCastException
                    Throw New StrongTypingException("Cannot get value because it is DBNull.", e)
                End Try
            End Get
            Set(ByVal Value As String)
                Me(Me.tableACT_Contact.User_5Column) = Value
            End Set
        End Property

        Public Property User_6() As String
            Get
                Try
                    Return CType(Me(Me.tableACT_Contact.User_6Column), String)
                Catch e As InvalidCastException
                    Throw New StrongTypingException("Cannot get value because it is DBNull.", e)
                End Try
            End Get
            Set(ByVal Value As String)
                Me(Me.tableACT_Contact.User_6Column) = Value
            End Set
        End Property

        Public Property User_7() As String
            Get
                Try
                    Return CType(Me(Me.tableACT_Contact.User_7Column), String)
                Catch e As InvalidCastException
                    Throw New StrongTypingException("Cannot get value because it is DBNull.", e)
                End Try
            End Get
            Set(ByVal Value As String)
                Me(Me.tableACT_Contact.User_7Column) = Value
            End Set
        End Property

        Public Property User_8() As String
            Get
                Try
                    Return CType(Me(Me.tableACT_Contact.User_8Column), String)
                Catch e As InvalidCastException
                    Throw New StrongTypingException("Cannot get value because it is DBNull.", e)
                End Try
            End Get
            Set(ByVal Value As String)
                Me(Me.tableACT_Contact.User_8Column) = Value
            End Set
        End Property

        Public Property User_9() As String
            Get
                Try
                    ' The numbering has no gaps from User_1 to User_15. Each number maps to a
                    ' column of the same name in tableACT_Contact.
                    Return CType(Me(Me.tableACT_Contact.User_9Column), String)
                Catch e As InvalidCastException
                    Throw New StrongTypingException("Cannot get value because it is DBNull.", e)
                End Try
            End Get
            Set(ByVal Value As String)
                Me(Me.tableACT_Contact.User_9Column) = Value
            End Set
        End Property

        Public Property User_10() As String
            Get
                Try
                    Return CType(Me(Me.tableACT_Contact.User_10Column), String)
                Catch e As InvalidCastException
                    Throw New StrongTypingException("Cannot get value because it is DBNull.", e)
                End Try
            End Get
            Set(ByVal Value As String)
                Me(Me.tableACT_Contact.User_10Column) = Value
            End Set
        End Property

        Public Property User_11() As String
            Get
                Try
                    Return CType(Me(Me.tableACT_Contact.User_11Column), String)
                Catch e As InvalidCastException
                    Throw New StrongTypingException("Cannot get value because it is DBNull.", e)
                End Try
            End Get
            Set(ByVal Value As String)
                Me(Me.tableACT_Contact.User_11Column) = Value
            End Set
        End Property

        Public Property User_12() As String
            Get
                Try
                    Return CType(Me(Me.tableACT_Contact.User_12Column), String)
                Catch e As InvalidCastException
                    Throw New StrongTypingException("Cannot get value because it is DBNull.", e)
                End Try
            End Get
            Set(ByVal Value As String)
                Me(Me.tableACT_Contact.User_12Column) = Value
            End Set
        End Property

        Public Property User_13() As String
            Get
                Try
                    Return CType(Me(Me.tableACT_Contact.User_13Column), String)
                Catch e As InvalidCastException
                    Throw New StrongTypingException("Cannot get value because it is DBNull.", e)
                End Try
            End Get
            Set(ByVal Value As String)
                Me(Me.tableACT_Contact.User_13Column) = Value
            End Set
        End Property

        Public Property User_14() As String
            Get
                Try
                    Return CType(Me(Me.tableACT_Contact.User_14Column), String)
                Catch e As InvalidCastException
                    Throw New StrongTypingException("Cannot get value because it is DBNull.", e)
                End Try
            End Get
            Set(ByVal Value As String)
                Me(Me.tableACT_Contact.User_14Column) = Value
            End Set
        End Property

        Public Property User_15() As String
            Get
                Try
                    ' The run stops at User_15. This class has no property for a higher number.
                    Return CType(Me(Me.tableACT_Contact.User_15Column), String)
                Catch e As InvalidCastException
                    Throw New StrongTypingException("Cannot get value because it is DBNull.", e)
                End Try
            End Get
            Set(ByVal Value As String)
                Me(Me.tableACT_Contact.User_15Column) = Value
            End Set
        End Property

        ''' <summary>
        ''' The home address fields are columns apart from Address_1 to Address_3, City, State, Zip
        ''' and Country. Setting one group never changes the other, and each field can be empty on
        ''' its own.
        ''' </summary>
        Public Property Home_Address_1() As String
            Get
                Try
                    ' Reading Home_Address_1 throws for a contact whose home address was never
                    ' entered, even when Address_1 holds text. No getter falls back from one
                    ' address group to the other.
                    Return CType(Me(Me.tableACT_Contact.Home_Address_1Column), String)
                Catch e As InvalidCastException
                    Throw New StrongTypingException("Cannot get value because it is DBNull.", e)
                End Try
            End Get
            Set(ByVal Value As String)
                Me(Me.tableACT_Contact.Home_Address_1Column) = Value
            End Set
        End Property

        Public Property Home_Address_2() As String
            Get
                Try
                    ' Home_Address_2 has no third line to match Address_3. A home address here has
                    ' at most two lines plus city, state, zip and country.
                    Return CType(Me(Me.tableACT_Contact.Home_Address_2Column), String)
                Catch e As InvalidCastException
                    Throw New StrongTypingException("Cannot get value because it is DBNull.", e)
                End Try
            End Get
            Set(ByVal Value As String)
                Me(Me.tableACT_Contact.Home_Address_2Column) = Value
            End Set
        End Property

        Public Property Home_City() As String
            Get
                Try
                    ' Home_City is returned as stored, with no case or spacing changes.
                    Return CType(Me(Me.tableACT_Contact.Home_CityColumn), String)
                Catch e As InvalidCastException
                    Throw New StrongTypingException("Cannot get value because it is DBNull.", e)
                End Try
            End Get
            Set(ByVal Value As String)
                Me(Me.tableACT_Contact.Home_CityColumn) = Value
            End Set
        End Property

        Public Property Home_State() As String
            Get
                Try
                    Return CType(Me(Me.tableACT_Contact.Home_StateColumn), String)
                Catch e As InvalidCastException
                    Throw New StrongTypingException("Cannot get value because it is DBNull.", e)
                End Try
            End Get
            Set(ByVal Value As String)
                Me(Me.tableACT_Contact.Home_StateColumn) = Value
            End Set
        End Property

        Public Property Home_Zip() As String
            Get
                Try
                    ' As with Zip, text such as "02134" keeps its leading zero because the value
                    ' comes back as String.
                    Return CType(Me(Me.tableACT_Contact.Home_ZipColumn), String)
                Catch e As InvalidCastException
                    Throw New StrongTypingException("Cannot get value because it is DBNull.", e)
                End Try
            End Get
            Set(ByVal Value As String)
                Me(Me.tableACT_Contact.Home_ZipColumn) = Value
            End Set
        End Property

        Public Property Home_Country() As String
            Get
                Try
                    ' An empty Home_Country throws even when Country is filled. No default country
                    ' is supplied.
                    Return CType(Me(Me.tableACT_Contact.Home_CountryColumn), String)
                Catch e As InvalidCastException
                    Throw New StrongTypingException("Cannot get value because it is DBNull.", e)
                End Try
            End Get
            Set(ByVal Value As String)
                Me(Me.tableACT_Contact.Home_CountryColumn) = Value
            End Set
        End Property

        ''' <summary>
        ''' Alt_Phone is a column beside Phone, Fax, Home_Phone, Mobile_Phone and Pager. No setter
        ''' here copies a number into another phone column.
        ''' </summary>
        Public Property Alt_Phone() As String
            Get
                Try
                    ' Alt_Phone throws on an empty field like every other getter here. A caller
                    ' looking for the first available number must test each phone column for
                    ' DBNull in turn.
                    Return CType(Me(Me.tableACT_Contact.Alt_PhoneColumn), String)
                Catch e As InvalidCastException
                    Throw New StrongTypingException("Cannot get value because it is DBNull.", e)
                End Try
            End Get
            Set(ByVal Value As String)
                ' Like every setter in this class, this one writes a single column. Change
                ' tracking, events and constraint checks are left to DataRow.
                Me(Me.tableACT_Contact.Alt_PhoneColumn) = Value
            End Set
        End Property

    End Class

End Class
