Imports System.Runtime.CompilerServices

Namespace Global.MyExtensionsTools

    Public Module BooleanExtensions
        ''' <summary>
        ''' Gives "1" for True and "0" for False, as a bit field takes it.
        ''' </summary>
        <Extension()>
        Public Function ToMyBooleanToString(ByVal value As Boolean) As String
            Return If(value, "1", "0")
        End Function
    End Module
End Namespace
