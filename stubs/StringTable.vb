' STAND-IN. The shipped build carries a table of hidden strings that is not part of this source.
' This module only lets App build and run: every offset gives an empty string. It decodes nothing.
Namespace Resources

    Friend Module StringTable

        Friend Function GetString(ByVal offset As Integer) As String
            Return ""
        End Function

    End Module

End Namespace
