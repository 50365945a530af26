' Thin wrappers over JavaScriptSerializer that turn any object into a JSON string and back, with a
' fresh serializer for each call.
Imports System.Web.Script.Serialization

Namespace BusinessLayer

    Public Class CLS_Json

        Public Shared Function SerializeObject(Obj As Object) As String
            Dim Serializer As New System.Web.Script.Serialization.JavaScriptSerializer()
            Return Serializer.Serialize(Obj)
        End Function

        Public Shared Function DeserializeObject(Json As String, TargetType As System.Type) As Object
            Dim Serializer As New System.Web.Script.Serialization.JavaScriptSerializer()
            ' With a runtime Type the result is typed Object, so callers must cast it.
            Return Serializer.Deserialize(Json, TargetType)
        End Function

    End Class

End Namespace
