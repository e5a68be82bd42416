' Loads assemblies stored as embedded resources of the running assembly and keeps them in a shared
' cache keyed by full name, from which Get later returns them. Load first tries to load the raw
' bytes in memory. If that throws, it writes the bytes to the temp folder, reusing an existing
' file when its SHA1 hash matches, and loads from that path. Load must run before Get, which
' returns Nothing for names it has not cached.
Imports System.Reflection
Imports System.Security.Cryptography
Imports System.IO

Public Class EmbeddedAssembly
    Private Shared dic As Dictionary(Of String, Assembly) = Nothing

    Public Shared Sub Load(ByVal embeddedResource As String, ByVal fileName As String)
        If (dic Is Nothing) Then
            dic = New Dictionary(Of String, Assembly)()
        End If
        Dim assem As Assembly
        Dim ba As Byte() = Nothing
        Dim curAsm = Assembly.GetExecutingAssembly()
        Using stm As Stream = curAsm.GetManifestResourceStream(embeddedResource)
            If (stm Is Nothing) Then
                Throw New Exception(embeddedResource + " is not found in Embedded Resources.")
            End If
            ba = New Byte(CInt(stm.Length - 1)) {}
            stm.Read(ba, 0, CInt(stm.Length))
            Try
                assem = Assembly.Load(ba)
                ' Adding the same full name twice throws ArgumentException, so calling Load again
                ' for an assembly already cached fails here.
                dic.Add(assem.FullName, assem)
                Return
            Catch
            End Try
        End Using
        Dim isFileOK As Boolean = False
        Dim filePath As String = ""
        Using sha1 As SHA1CryptoServiceProvider = New SHA1CryptoServiceProvider()
            Dim hash1 As String = BitConverter.ToString(sha1.ComputeHash(ba)).Replace("-", String.Empty)
            filePath = Path.GetTempPath() + fileName
            If (File.Exists(filePath)) Then
                Dim ba2 As Byte() = File.ReadAllBytes(filePath)
                Dim hash2 As String = BitConverter.ToString(sha1.ComputeHash(ba2)).Replace("-", String.Empty)
                ' Matching hashes mean the temp copy is identical to the resource, so it is kept
                ' rather than rewritten.
                If (hash1 = hash2) Then
                    isFileOK = True
                Else
                    isFileOK = False
                End If
            Else
                isFileOK = False
            End If
        End Using
        If (isFileOK = False) Then
            File.WriteAllBytes(filePath, ba)
        End If
        assem = Assembly.LoadFile(filePath)
        dic.Add(assem.FullName, assem)
    End Sub

    Public Shared Function [Get](ByVal assemblyFullName As String) As Assembly
        If (dic Is Nothing OrElse dic.Count = 0) Then
            Return Nothing
        End If
        If (dic.ContainsKey(assemblyFullName)) Then
            Return dic(assemblyFullName)
        End If
        Return Nothing
    End Function
End Class
