Imports System.Windows.Forms
Imports System.Drawing
Imports BELTETO.Core
Imports BELTETO.Core.Presentation
Imports BELTETO.Core.Utils

''' <summary>
''' User control that hosts the tree. It raises refreshTree and showChart for the owning dialog to
''' handle.
''' </summary>
Public Class InsightScopeTreeCtrl

  Public Event refreshTree()
  Public Event showChart(cursorPos As Point)

  Private mTreeView As InsightScopeTree

  ''' <summary>
  ''' Reference to tree control used in the dialogue
  ''' </summary>
  ''' <value></value>
  ''' <returns></returns>
  ''' <remarks></remarks>
  Public Property TreeHandler() As InsightScopeTree
    Get
      Return mTreeView
    End Get
    Set(ByVal value As InsightScopeTree)
      mTreeView = value
    End Set
  End Property

  ''' <summary>
  ''' array of result bunches representing a matrix
  ''' </summary>
  ''' <remarks>Stores the matrix as a one dimensional one, in order to save memory
  ''' and processing time used for the GC/Death of many objects</remarks>
  Private lstCurResBunch() As Integer

  ''' <remarks>Stores the matrix as a one dimensional one, in order to save memory
  ''' and processing time used for the GC/Death of many objects</remarks>
  Public ReadOnly Property CurrentResultBunches() As Integer()
    Get
      ' Returns the array itself, so callers share and can change its contents. It is Nothing
      ' until it is assigned.
      Return lstCurResBunch
    End Get
  End Property

  ''' <summary>
  ''' index of row for selected result bunch in matrix
  ''' </summary>
  ''' <value></value>
  ''' <returns></returns>
  ''' <remarks>If value closed to -1 It sets the next row to be processed.
  ''' Otherwise it simply sets the index in matrix</remarks>
  Private mCurResultIndex As Integer = 0
  Public Property CurResultIndex() As Integer
    Get
      Return mCurResultIndex
    End Get
    Set(ByVal value As Integer)
      ' In effect any value of 0 or more is stored and negative values are ignored. The first
      ' test only matches 0 or Length - 1, which the second branch accepts too; for example,
      ' with Length 4 and value 3, CInt(0.75) = 1 and 1 * 4 - 1 = 3.
      If lstCurResBunch IsNot Nothing AndAlso value < lstCurResBunch.Length AndAlso
          value = Math.Max(CInt(value / lstCurResBunch.Length) * lstCurResBunch.Length - 1, 0) Then
        mCurResultIndex = value
      ElseIf value >= 0 Then
        mCurResultIndex = value
      End If
    End Set
  End Property

End Class
