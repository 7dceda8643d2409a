' The kinds of ACT! item, numbered as the program's ACT! icons (contact 5, call 6, meeting 7,
' to-do 8, group 9, note 10), which the list views use as item kinds.
Public Class ActDatabase
    Public Enum ActItemTypes
        CONTACT = 5
        [CALL] = 6
        MEETING = 7
        TODO = 8
        GROUP = 9
        NOTE = 10
    End Enum
End Class
