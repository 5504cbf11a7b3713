' Prepares the download area and opens its overview window: constructing a DownloadAreaMngr runs
' the shared setup, which fills the module-level Glob1, and Startup then shows Glob1's overview
' form modally, refusing to run unless that setup has finished.
Imports System
Imports System.Windows.Forms

Public Module MeGlob
    Public Glob1 As GlobalDeclarations1 = New GlobalDeclarations1
End Module

Public Class DownloadAreaMngr
    ''' <summary>
    ''' Shared across instances; True only after the localisation database and Glob1 have both
    ''' initialised, and reset to False if either step throws.
    ''' </summary>
    Private Shared initDone As Boolean = False

    Public Sub New()
        Init()
    End Sub

    ''' <summary>
    ''' Runs on every construction, since nothing here checks initDone first.
    ''' </summary>
    Private Shared Sub Init()
        Application.EnableVisualStyles()

        DeleteTempPath()

        Try
            ' The load is skipped when the database is already loaded, so building a second
            ' manager does not reload it.
            If Not LngSelect.LocalisationDb.IsLoaded Then
                LngSelect.LocalisationDb.Load(AppDomain.CurrentDomain.BaseDirectory & "\Lng.db")
            End If

            Glob1.Initialize()

            initDone = True
        Catch ex As Exception
            initDone = False
            Throw New Exception("Error in function DownloadAreaMngr.Init: " & ex.Message, ex)
        End Try
    End Sub

    Private Shared Sub Log(ByVal msg As String)
        Common.Diagnostics.Log.Write("DownloadArea - " & msg)
    End Sub

    Private Shared Sub DeleteTempPath()
        Dim tempDirectory As INavOptions.TempDirectory = New INavOptions.TempDirectory
        tempDirectory.CreateDirectory()
    End Sub

    Public Sub Startup()

        Try
            ' A failed Init leaves initDone False, so the form is never shown over half-built
            ' globals.
            If Not initDone Then
                Throw New Exception("Error in function DownloadAreaMngr.Startup: Init was not called!")
            End If

            Glob1.FormOverView.ShowDialog()
        Catch ex As Exception
            Throw
        End Try
    End Sub
End Class
