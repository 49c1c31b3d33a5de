Imports System.IO
Imports System.Runtime.Serialization.Formatters.Binary

Public Class DFM_Functions_Serialization

    ''' <summary>
    ''' A deep copy of a serializable object, made by a round trip through the BinaryFormatter.
    ''' </summary>
    Public Function CloneObject(ByVal oSource As Object) As Object
        Dim oFormatter As New BinaryFormatter
        Using stmBuffer As New MemoryStream
            oFormatter.Serialize(stmBuffer, oSource)
            stmBuffer.Position = 0
            Return oFormatter.Deserialize(stmBuffer)
        End Using
    End Function

End Class
