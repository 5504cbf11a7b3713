Imports System.Collections.Generic

''' <summary>
''' Verwaltet Anmelder suchdaten.
''' </summary>
Public Class TypeSipAssTerm

    ''' <summary>
    ''' Syntax id
    ''' </summary>
    Public AtId As Long = 0

    ''' <summary>
    ''' Syntax name
    ''' </summary>
    Public Name As String = ""

    ''' <summary>
    ''' Anzahl der zugehörigen Fundstellen.
    ''' </summary>
    Public FamCount As Long = 0

    ''' <summary>
    ''' Liste der zugehörigen Anmelder.
    ''' </summary>
    Public AssLst As List(Of TypeSipAss) = New List(Of TypeSipAss)

    ''' <summary>
    ''' Liste der Referenzen.
    ''' </summary>
    Public RefLst As List(Of TypeSipAssTerm) = New List(Of TypeSipAssTerm)()

    ''' <summary>
    ''' Ausgabe der Familieanzahl Relevant bei Referenzen
    ''' </summary>
    Public RefCountList As Dictionary(Of Long, Long) = New Dictionary(Of Long, Long)

    ''' <summary>
    '''     Initializiert die .
    ''' </summary>
    ''' <param name="id">Da eines syntax.</param>
    ''' <param name="txt">Syntax</param>
    ''' <param name="inFamCnt">fundstellen.</param>
    Public Sub New(ByVal id As Long, ByVal txt As String, ByVal inFamCnt As Long)
        ' The name is trimmed, so a Nothing txt throws NullReferenceException; AssLst, RefLst
        ' and RefCountList always start empty, never Nothing.
        AtId = id
        Name = txt.Trim
        FamCount = inFamCnt
    End Sub
End Class

''' <summary>
''' Eineanmelder ID
''' </summary>
Public Class TypeSipAss

    ''' <summary>
    ''' Id des Anmelders
    ''' </summary>
    Public AuId As Long = 0

    ''' <summary>
    ''' Name des Anmelders
    ''' </summary>
    Public Name As String = ""

    ''' <summary>
    ''' Initializiert die Klasse.
    ''' </summary>
    Public Sub New(ByVal id As Long, ByVal txt As String)
        ' The name is trimmed here as well; a Nothing txt throws.
        AuId = id
        Name = txt.Trim
    End Sub
End Class

''' <summary>
'''     eine Anmeler Gruppe.
''' </summary>
Public Class TypeSipAssTermGroup
    ''' <summary>
    ''' Gruppen ID
    ''' </summary>
    Public AgId As Long = 0

    ''' <summary>
    ''' Gruppen Name
    ''' </summary>
    Public Name As String = ""

    ''' <summary>
    ''' Liste der Anmelder .
    ''' </summary>
    Public atList As Dictionary(Of Long, TypeSipAssTerm) = New Dictionary(Of Long, TypeSipAssTerm)

    ''' <summary>
    ''' Initializiert die Object.
    ''' </summary>
    Public Sub New(ByVal grpid As Long, ByVal grpname As String)

        ' Unlike the other constructors, grpname is stored as given, without trimming, and
        ' atList starts empty.
        AgId = grpid
        Name = grpname

    End Sub
End Class
