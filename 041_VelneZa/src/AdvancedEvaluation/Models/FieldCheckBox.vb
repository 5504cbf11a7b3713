' A check box field holds a set of options keyed by server id, and each option tracks its own
' loaded, current and temporary state. The field counts as changed when any option's current value
' differs from its start value. Opening the temporary state copies each option's TempValue into
' its Value. New options are created on the server first and are added locally only once the reply
' parses into an option.
Namespace AdvancedEvaluation.Models
    Public Class FieldCheckBox : Inherits FieldBase
        Public Property AllowMultipleSelection As Boolean

        ''' <summary>
        ''' An empty Values collection gives False; the loop returns at the first changed option.
        ''' </summary>
        Public Overrides ReadOnly Property ValueChanged As Boolean
            Get
                For Each val As CheckBoxValue In Values.Values
                    If val.ValueChanged Then
                        Return True
                    End If
                Next
                Return False
            End Get
        End Property

        Public Sub New(inId As Long, inName As String, inIsTemplate As Boolean, inAllowMultipleSelection As Boolean, inRequired As Boolean)
            MyBase.New(FieldTypes.CheckBox, inId, inName, inIsTemplate, inRequired)
            AllowMultipleSelection = inAllowMultipleSelection
        End Sub

        ''' <summary>
        ''' One selectable option. SetStartValue sets both the start and the current value, so
        ''' ValueChanged is False right after loading. For example, SetStartValue(False), then
        ''' TempValue = True and OpenTemporary, leaves Value True and ValueChanged True.
        ''' </summary>
        Public Class CheckBoxValue
            Private ReadOnly _id As Long
            Public ReadOnly Property Id As Long
                Get
                    Return _id
                End Get
            End Property

            Private _name As String
            Public Property Name As String
                Get
                    Return _name
                End Get
                Set(value As String)
                    _name = value
                End Set
            End Property

            Public Property Points As Long
            Private _Value As Boolean
            Private _TempValue As Boolean = False

            Private _startValue As Boolean = False

            Public Sub New(inId As Long, inName As String)
                _id = inId
                _name = inName
            End Sub

            Public Function Delete() As Boolean
                ' Deletes only this option on the server, as kind FieldType, which is distinct
                ' from the Field kind that FieldBase.Delete uses for the whole field.
                Dim inputxml As String = Xml.Creator.Delete(Id, AdvancedEvaluationType.FieldType)
                Dim rc As String = ""
                Dim retId As Integer = 0
                Return SimpleInterface.ExecuteProcess(ServerObject.Type.AdvEvaluation, inputxml, rc, retId)
            End Function

            Public Property Value As Boolean
                Get
                    Return _Value
                End Get
                Set(value As Boolean)
                    _Value = value
                End Set
            End Property

            Public Property TempValue As Boolean
                Get
                    Return _TempValue
                End Get
                Set(value As Boolean)
                    _TempValue = value
                End Set
            End Property

            Public ReadOnly Property ValueChanged As Boolean
                Get
                    Return Value <> _startValue
                End Get
            End Property

            Public Sub SetStartValue(val As Boolean)
                _startValue = val
                Value = val
            End Sub

            Public Sub OpenTemporary()
                Value = TempValue
            End Sub
        End Class

        Private ReadOnly _values As New SortedDictionary(Of Long, CheckBoxValue)
        Public ReadOnly Property Values As SortedDictionary(Of Long, CheckBoxValue)
            Get
                Return _values
            End Get
        End Property


        ''' <summary>
        ''' The option is created with this field's Id as parent and the CheckBox type. A failed
        ''' call or a reply that parses to Nothing both return Nothing and leave Values unchanged,
        ''' and a duplicate id makes Add throw.
        ''' </summary>
        Public Function AddValue(inName As String) As CheckBoxValue
            Dim outputXml As String = ""
            Dim inputxml As String = Xml.Creator.NewFieldType(Id, inName, FieldTypes.CheckBox)
            Dim retId As Integer = 0
            If SimpleInterface.ExecuteProcess(ServerObject.Type.AdvEvaluation, inputxml, outputXml, retId) Then
                Dim result As CheckBoxValue = Xml.Parser.ParseAddCategoryValueXml(outputXml)
                If result IsNot Nothing Then
                    Values.Add(result.Id, result)
                    Return result
                Else
                    Return Nothing
                End If
            Else
                Return Nothing
            End If
        End Function

        ''' <summary>
        ''' Delegates to each option, so an option whose TempValue was never set becomes False.
        ''' </summary>
        Public Overrides Sub OpenTemporary()
            For Each value In Values.Values
                value.OpenTemporary()
            Next
        End Sub
    End Class
End Namespace
