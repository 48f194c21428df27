Imports System.Reflection
Imports System.IO
Imports System.Security.Cryptography
''' <summary>
''' Keeps assemblies loaded from embedded resources, keyed by FullName, so Get can return them
''' later.
''' </summary>
Public Class EmbeddedAssembly
    Public Sub New()
    End Sub
    Shared dic As Dictionary(Of String, Assembly) = Nothing

    ''' <summary>
    ''' Load embedded dll
    ''' </summary>
    ''' <param name="embeddedResource">ex : "MyDotNetApp.Resources.MyDll.dll"</param>
    ''' <param name="fileName">ex : "MyDll.dll"</param>
    Public Shared Sub Load(embeddedResource As [String], fileName As [String])
        If dic Is Nothing Then
            dic = New Dictionary(Of String, Assembly)()
        End If

        Dim ba As [Byte]() = Nothing
        Dim asm As Assembly = Nothing
        Dim curAsm = Assembly.GetExecutingAssembly()

        Using stm = curAsm.GetManifestResourceStream(embeddedResource)
            ' Either the file is not existed or it is not mark as embedded resource
            If stm Is Nothing Then
                Throw New Exception(embeddedResource + " is not found in Embedded Resources.")
            End If

            ' Get byte[] from the file with Default.NameSpace.FileName.dll)
            ba = New [Byte](stm.Length - 1) {}
            ' A single Read is expected to fill the whole buffer.
            stm.Read(ba, 0, CInt(stm.Length))

            Try
                ' Loading from bytes is tried first. Any failure here falls through to loading
                ' from a temp file.
                asm = Assembly.Load(ba)
                dic.Add(asm.FullName, asm)
                Return
            Catch

            End Try
        End Using

        ' Fix references bug
        Dim bFileMatches As Boolean = False
        Dim filePath As String = ""
        Using sha1 = New SHA1CryptoServiceProvider()
            '====================================,
            ' 1. If file is not existed, create it
            ' 2. If it is existed, check the hash
            '   If they are different (修改 or 被換掉),
            '       then rewrite the file
            '   Else leave it
            '====================================,
            Dim resHash = BitConverter.ToString(sha1.ComputeHash(ba)).Replace("-", [String].Empty)

            ' GetTempPath ends with a separator, so fileName is appended directly.
            filePath = Path.GetTempPath() + fileName

            If File.Exists(filePath) Then
                Dim fileBA = File.ReadAllBytes(filePath)
                Dim fileHash = BitConverter.ToString(sha1.ComputeHash(fileBA)).Replace("-", [String].Empty)

                If resHash = fileHash Then
                    bFileMatches = True
                Else
                    bFileMatches = False
                End If
            Else
                bFileMatches = False
            End If

        End Using

        If Not bFileMatches Then
            File.WriteAllBytes(filePath, ba)
        End If

        ' Replace the dll reference path with new disk file
        asm = Assembly.LoadFile(filePath)

        dic.Add(asm.FullName, asm)
    End Sub

    Public Shared Function [Get](assemblyFullName As String) As Assembly
        ' Returns Nothing when nothing has been loaded or the name is unknown.
        If dic Is Nothing OrElse dic.Count = 0 Then
            Return Nothing
        End If

        If dic.ContainsKey(assemblyFullName) Then
            Return dic(assemblyFullName)
        End If

        Return Nothing
    End Function
End Class
