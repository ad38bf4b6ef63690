Namespace App.Singletons
''' <summary>
''' Plain stand-in for the program's encoded string table, which is not part of the source. It holds
''' no table and decodes nothing: every string reads as empty.
''' </summary>
Friend NotInheritable Class StringTable
    Friend Shared Function ReadString(index As Integer) As String
        Return String.Empty
    End Function
End Class

''' <summary>
''' Plain stand-in for the program's encoded number table, which is not part of the source. It holds
''' no table and decodes nothing: every number reads as 0.
''' </summary>
Friend NotInheritable Class EmbeddedBytes
    Friend Shared Function ReadInt(offset As Integer) As Integer
        Return 0
    End Function
End Class
End Namespace
