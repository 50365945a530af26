' Maps names raised by the AppDomain ResourceResolve event to assemblies, answering only requests
' made by this assembly. RegisterResolver attaches the handler, and the first matching request
' builds a shared lookup table once, under a lock. The table comes from a colon-separated string
' of pipe-separated entries: the first field is an assembly name and every later field is a key
' for it.
Imports System.Reflection

Friend NotInheritable Partial Class EmbeddedAssemblyResolver
  Shared ReadOnly ownAssembly As Assembly = GetType(EmbeddedAssemblyResolver).Assembly

  Shared assemblies As Dictionary(Of String, EmbeddedAssembly)

  Friend Shared Sub RegisterResolver()
    AddHandler AppDomain.CurrentDomain.ResourceResolve, New ResolveEventHandler(AddressOf OnResourceResolve)
  End Sub

  Private Shared Function OnResourceResolve(sender As Object, args As ResolveEventArgs) As Assembly
    ' Requests from any other assembly get Nothing.
    If args.RequestingAssembly IsNot ownAssembly Then
      Return Nothing
    End If

    EnsureInitialized()

    Dim embedded As EmbeddedAssembly = Nothing
    ' Lookup is ordinal, so keys are case-sensitive; unknown names yield Nothing.
    If Not assemblies.TryGetValue(args.Name, embedded) Then
      Return Nothing
    End If

    Return embedded.a()
  End Function

  Private Shared Sub EnsureInitialized()
    ' Fast path skips the lock once the table is published.
    If assemblies IsNot Nothing Then
      Return
    End If

    SyncLock ownAssembly
      If assemblies Is Nothing Then
        Dim text = StringLookup.a(1663598431)
        Dim entries = text.Split(":"c)
        Dim entryCount = entries.Length

        ' 70 only presizes the dictionary.
        Dim dictionary = New Dictionary(Of String, EmbeddedAssembly)(70, StringComparer.Ordinal)

        For entryIndex As Integer = 0 To entryCount - 1
          Dim entry = entries(entryIndex)
          Dim parts = entry.Split("|"c)

          Dim embedded = New EmbeddedAssembly(parts(0))
          For partIndex As Integer = 1 To parts.Length - 1
            Dim key = parts(partIndex)
            ' Entry "A|x|y" maps x and y to one shared wrapper for A; a key repeated anywhere
            ' makes Add throw.
            dictionary.Add(key, embedded)
          Next
        Next

        ' Assigned only after it is fully built, so readers never see a partial table.
        assemblies = dictionary

      End If
    End SyncLock
  End Sub

  Private NotInheritable Partial Class EmbeddedAssembly
    Private Shared Function LoadAssembly(name As String) As Assembly
      Dim result As Assembly = AssemblyLocator.b(name)
      ' Falls back to Assembly.Load when the first lookup returns Nothing.
      If result Is Nothing Then
        result = Assembly.Load(name)
      End If

      Return result
    End Function

    Private ReadOnly assemblyName As String
    Private loadedAssembly As Assembly

    Friend Sub New(name As String)
      assemblyName = name
    End Sub
  End Class
End Class
