' Reflection helpers that create instances by type, make shallow property copies of objects and
' read the values of constant fields. CopyPropertyValues builds its copy through CreateObject, and
' GetConstantValueStringCollection reads its fields through GetConstantFieldInfoArray. Failures
' are logged to the console and rethrown as a new Exception whose Spanish message includes the
' original one.
Namespace BusinessLayer

    Public Class CLS_Reflection

        Public Shared Function CreateObject(ByVal iType As Type) As Object
            ' Activator.CreateInstance needs a parameterless constructor on iType and throws
            ' otherwise.
            Return Activator.CreateInstance(iType)
        End Function

        Public Shared Function CopyPropertyValues(SourceObject As Object) As Object
            Try
                If SourceObject Is Nothing Then Throw New Exception("No puede convertirse un objeto nulo.")

                ' The copy has the source's runtime type, not the declared type of the argument.
                Dim NewObject As Object = CreateObject(SourceObject.GetType)
                Dim ListOfProperties As System.Reflection.PropertyInfo() = SourceObject.GetType().GetProperties()

                If ListOfProperties IsNot Nothing Then
                    If ListOfProperties.Length > 0 Then
                        For PropertyCounter = 0 To ListOfProperties.Length - 1
                            Dim CurrentProperty As System.Reflection.PropertyInfo = ListOfProperties(PropertyCounter)
                            If CurrentProperty.CanWrite Then 'Validamos que el valor no sea de solo lectura
                                ' Each writable public property gets the source's value;
                                ' reference-type values are shared, not cloned, and read-only
                                ' properties keep what the constructor set.
                                CurrentProperty.SetValue(NewObject, CurrentProperty.GetValue(SourceObject, Nothing), Nothing)
                            End If
                        Next
                    End If
                End If

                Return NewObject

            Catch ex As Exception
                Dim ErrorMessage As String = String.Format("Ocurrió el siguiente error al copiar los valores de un objeto: {0}", ex.Message)
                Console.WriteLine(ErrorMessage)
                Throw New Exception(ErrorMessage)
            End Try
        End Function

        Public Shared Function GetConstantFieldInfoArray(TargetType As System.Type) As System.Reflection.FieldInfo()
            Try
                ' FlattenHierarchy adds public constants declared on base types; only static
                ' members are requested, as constants are static.
                Dim FieldInfoArray As System.Reflection.FieldInfo() = TargetType.GetFields(Reflection.BindingFlags.Static Or Reflection.BindingFlags.Public Or Reflection.BindingFlags.FlattenHierarchy)
                Dim FieldInfoList As New System.Collections.ArrayList()
                For Each TemporalFieldInfo As System.Reflection.FieldInfo In FieldInfoArray
                    If Not TemporalFieldInfo.IsInitOnly Then
                        ' IsLiteral holds only for Const fields, so ReadOnly fields are left out;
                        ' enum members are literal fields too, so an enum type yields every
                        ' member.
                        If TemporalFieldInfo.IsLiteral Then
                            FieldInfoList.Add(TemporalFieldInfo)
                        End If
                    End If
                Next
                ' ToArray with a Type builds a real FieldInfo array, so the DirectCast succeeds; a
                ' type without constants gives an empty array.
                Return DirectCast(FieldInfoList.ToArray(GetType(Reflection.FieldInfo)), System.Reflection.FieldInfo())
            Catch ex As Exception
                Dim ErrorMessage As String = String.Format("Ocurrió el siguiente error al obtener los datos de los campos constantes: {0}", ex.Message)
                Console.WriteLine(ErrorMessage)
                Throw New Exception(ErrorMessage)
            End Try
        End Function

        Public Shared Function GetConstantValueStringCollection(ByVal TargeType As Type, ByVal ConvertToLowerCase As Boolean, ByVal TrimWhiteSpace As Boolean) As System.Collections.Specialized.StringCollection
            Try
                Dim retStringCollection As System.Collections.Specialized.StringCollection = Nothing
                Dim constantFieldInfoArray As System.Reflection.FieldInfo() = CLS_Reflection.GetConstantFieldInfoArray(TargeType)
                Dim tempStringValue As String = String.Empty
                Dim tempValue As Object = Nothing
                Dim tempStringCollection As System.Collections.Specialized.StringCollection = New System.Collections.Specialized.StringCollection()
                Dim currentFieldInfo As System.Reflection.FieldInfo
                For Each currentFieldInfo In constantFieldInfoArray
                    tempValue = Nothing
                    tempStringValue = String.Empty
                    ' Constants are static, so the instance argument is Nothing; a constant whose
                    ' value is Nothing makes ToString throw, and the catch wraps it.
                    tempValue = currentFieldInfo.GetValue(Nothing)
                    If ConvertToLowerCase Then
                        tempStringValue = tempValue.ToString().ToLower()
                    Else
                        tempStringValue = tempValue.ToString()
                    End If
                    If TrimWhiteSpace Then
                        tempStringValue = tempStringValue.Trim()
                    End If
                    ' Values keep the order of the field array and duplicates are kept; ToLower
                    ' follows the current culture.
                    tempStringCollection.Add(tempStringValue)
                Next
                Return tempStringCollection
            Catch ex As Exception
                Dim ErrorMessage As String = String.Format("Ocurrió el siguiente error al obtener los valores de la colección de cadenas: {0}", ex.Message)
                Console.WriteLine(ErrorMessage)
                Throw New Exception(ErrorMessage)
            End Try
        End Function

    End Class
End Namespace
