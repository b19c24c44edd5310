' Stands in for the Wibu-Systems CodeMeter WUPI licensing runtime (namespace WupiEngine). No
' licence key exists here, so it grants nothing: the program counts as encrypted with no key, and
' the licence check stays in force.

Namespace WupiEngine

    Public Class Wupi
        ''' <summary>
        ''' The caller reads 0 as STATUS_NOT_ENCRYPTED, 10 as STATUS_KEY_TESTER and any other value
        ''' as encrypted. 1 is one such other value.
        ''' </summary>
        Private Const STATUS_ENCRYPTED As Integer = 1

        ''' <summary>
        ''' Whatever is asked, no key answers, so the answer is always "encrypted".
        ''' </summary>
        Public Shared Function QueryInfo(ByVal infoType As Integer, ByVal infoIndex As Integer) As Integer
            Return STATUS_ENCRYPTED
        End Function
    End Class

    ''' <summary>
    ''' A licence that is required and missing; Lics names the licences that would do.
    ''' </summary>
    Public Class WupiException
        Inherits Exception

        Public ReadOnly Property Lics As IEnumerable(Of License)

        Public Sub New(ByVal message As String, ByVal lics As IEnumerable(Of License))
            MyBase.New(message)
            Me.Lics = lics
        End Sub
    End Class

    Public Class License
        Public ReadOnly Property ProductCode As Integer

        Public Sub New(ByVal productCode As Integer)
            Me.ProductCode = productCode
        End Sub
    End Class

End Namespace
