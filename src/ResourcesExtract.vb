' Copies an embedded resource of the running assembly to a file on disk, picking the resource by a
' partial, case-insensitive name match.
Imports System.Reflection
Imports System.IO

Module ResourcesExtract
    Public Sub SaveToDisk(ByVal resourceName As String, ByVal fileName As String)
        Dim assem As Assembly = Assembly.GetExecutingAssembly()
        Dim listOfResources = assem.GetManifestResourceNames()

        For Each resource As String In listOfResources
            ' A case-insensitive substring test lets a short file name match a manifest name that
            ' carries a namespace prefix. Only the first match is used, and nothing is written
            ' when none matches.
            If (resource.ToLower().IndexOf(resourceName.ToLower()) <> -1) Then
                Using resourceStream As Stream = assem.GetManifestResourceStream(resource)
                    If resourceStream IsNot Nothing Then
                        Using reader As New BinaryReader(resourceStream)
                            ' The whole resource is read in one call; FileMode.Create then
                            ' replaces any existing file.
                            Dim buffer As Byte() = reader.ReadBytes(CInt(resourceStream.Length))
                            Using fileStream As New FileStream(fileName, FileMode.Create)
                                Using writer As New BinaryWriter(fileStream)
                                    writer.Write(buffer)
                                End Using
                            End Using
                        End Using
                    End If
                End Using

                ' Stops after the first matching name, even when its stream was Nothing.
                Return
            End If
        Next
    End Sub
End Module
