' Wraps a research task in the shared task view model behaviour, unchanged.
Option Explicit On
Option Strict On

Imports VelneZa.Tasks.Research

Namespace Tasks

Public Class ResearchTaskViewModel
    Inherits BaseTaskViewModel

    Public Sub New(ByVal inModel As ResearchTask)

        MyBase.New(inModel)

    End Sub

End Class

End Namespace
