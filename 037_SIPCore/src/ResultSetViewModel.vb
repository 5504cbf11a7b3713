' Exposes a TypeResult's Name for binding, and the setter writes straight through to the wrapped
' TypeResult object.
Imports IxsaLix.Types

Public Class ResultSetViewModel 
	Inherits WPFCommon.BaseViewModel

    Dim m_resultset As IxsaLix.Types.TypeResult

    Public Sub New(r As IxsaLix.Types.TypeResult)
        m_resultset = r
    End Sub

    Overloads Property Name As String
        Get
            Return m_resultset.Name
        End Get
        Set(value As String)
            m_resultset.Name = value
        End Set
    End Property
End Class
