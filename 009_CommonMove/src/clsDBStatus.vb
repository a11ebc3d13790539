''' <summary>
''' Btrieve status codes the record methods return; -1 marks failure.
''' </summary>
Public Class clsDBStatus
    Public Enum DB_STATUS
        GET_DATA = 0
        NOT_FOUND = 4
        EOF = 9
        UNMATCH_KEY = 8
        DOUBLE_KEY = 5
        DB_ERROR = -1
    End Enum
End Class
