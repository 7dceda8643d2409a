' Wraps a netact application object opened on one database file and moves its contact view to a
' given record. The constructor stores the path, creates the application object and opens the
' database, and each Open method relies on that opened object held in actApplication. All three
' navigation methods share one sequence: fetch the views, take view 1 as a contact view, go to an
' identifier and show the view. Failures are reported through
' ExceptionHandler.HandleMethodException and rethrown.
Imports MetaDataExceptionManagement
Imports netact

Public Class ActApplicationObject

    Public actDBPath As String
    Public actApplication As CActAppObjClass

    Public Sub New(ByVal actDatabasePath As String)

        Try

            actDBPath = actDatabasePath
            actApplication = New CActAppObjClass
            ' If opening the database fails, the exception is reported and rethrown, so the caller
            ' gets no instance.
            actApplication.OpenDB(actDBPath)

        Catch ex As Exception

            Call ExceptionHandler.HandleMethodException("Error creating new act application object", ex)
            Throw ex

        End Try

    End Sub

    Public Sub OpenContact(ByVal applicationID As String)

        Try

            Dim actViews As CAIViews
            Dim actContactView As CAIContactView
            Dim actContactID As String = applicationID

            actViews = CType(actApplication.Views(), CAIViews)
            ' The view is cast to CAIContactView; if view 1 is not of that type, the cast throws
            ' and the error is reported as a navigation failure.
            actContactView = CType(actViews.GetView(CShort(1)), CAIContactView)
            actContactView.Goto(actContactID)
            actContactView.Show(True)

        Catch ex As Exception

            Call ExceptionHandler.HandleMethodException("Error navigating to Act Contact", ex)
            Throw ex

        End Try

    End Sub

    Public Sub OpenActivity(ByVal applicationID As String, ByVal secondAppID As String)

        Try

            Dim actViews As CAIViews
            Dim actContactView As CAIContactView
            Dim actActivityID As String = applicationID
            Dim actContactID As String = secondAppID

            actViews = CType(actApplication.Views(), CAIViews)
            actContactView = CType(actViews.GetView(CShort(1)), CAIContactView)
            ' Navigation uses the second argument as the contact identifier, and OpenNote below
            ' follows the same steps.
            actContactView.Goto(actContactID)
            actContactView.Show(True)

        Catch ex As Exception

            Call ExceptionHandler.HandleMethodException("Error navigating to Act Activity", ex)
            Throw ex

        End Try

    End Sub

    Public Sub OpenNote(ByVal applicationID As String, ByVal secondAppID As String)

        Try

            Dim actViews As CAIViews
            Dim actContactView As CAIContactView
            Dim actNoteID As String = applicationID
            Dim actContactID As String = secondAppID

            actViews = CType(actApplication.Views(), CAIViews)
            actContactView = CType(actViews.GetView(CShort(1)), CAIContactView)
            actContactView.Goto(actContactID)
            actContactView.Show(True)

        Catch ex As Exception

            Call ExceptionHandler.HandleMethodException("Error navigating to Act Note", ex)
            Throw ex

        End Try

    End Sub

End Class
