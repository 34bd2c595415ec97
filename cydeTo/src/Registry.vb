Imports System.Security

Class Registry


    ''' <summary>
    ''' ReadAll reads nothing; it returns True, with False set only on the error path.
    ''' </summary>
    Public Function ReadAll() As Boolean
        On Error GoTo ErrHnd
        ReadAll = True
Exit_Func:
        Exit Function
ErrHnd:
        ReadAll = False
        Resume Exit_Func
    End Function

End Class
