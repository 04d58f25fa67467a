' Lets the program run with five libraries that are not on disk next to it (PdfFileWriter,
' DocumentFormat.OpenXml, SpreadsheetLight, DocX, Microsoft.VisualBasic.PowerPacks.Vs) by loading
' each one from the program's own embedded resources. At startup, AppStart attaches
' MyResolveEventHandler to the AppDomain's AssemblyResolve event. The runtime then calls that
' handler whenever normal assembly lookup fails. The handler matches the requested simple name and
' loads the matching library from its raw bytes. Option Compare Text makes the name tests with =
' case-insensitive.
Option Compare Text
Imports System.Reflection
Imports System.IO

Namespace My
    Partial Class MyApplication


        ''' <summary>
        ''' The handler must be attached before any type from these libraries is first used, because
        ''' AssemblyResolve is raised only at the moment normal lookup fails.
        ''' </summary>
        Private Sub AppStart(ByVal sender As System.Object, ByVal e As Microsoft.VisualBasic.ApplicationServices.StartupEventArgs) Handles Me.Startup
            Dim currentDomain As AppDomain = AppDomain.CurrentDomain
            AddHandler currentDomain.AssemblyResolve, New ResolveEventHandler(AddressOf MyResolveEventHandler)
        End Sub

        ''' <summary>
        ''' When a name matches, the resource is copied into a byte array and loaded. A name outside
        ''' the list, or any exception, returns Nothing, so the runtime reports its usual load
        ''' failure.
        ''' </summary>
        Private Shared Function MyResolveEventHandler(ByVal sender As Object, ByVal e As ResolveEventArgs) As Assembly
            Try
                Dim thisExe As Assembly = System.Reflection.Assembly.GetExecutingAssembly()
                ' e.Name is a full display name such as "DocX, Version=..., Culture=neutral,
                ' PublicKeyToken=...". Parsing it into an AssemblyName leaves just "DocX" in Name,
                ' so version and key are ignored when matching.
                Dim thisName As AssemblyName = New AssemblyName(e.Name)
                ' Satellite resource requests are declined early. String.Contains is ordinal, so
                ' this test is case-sensitive, unlike the = tests below.
                If thisName.Name.Contains(".resources") Then Return Nothing
                If thisName.Name = "PdfFileWriter" Then
                    Dim embeddedBytes As Byte()
                    Using inStream As MemoryStream = New MemoryStream()
                        Using outStream = New StreamReader(thisExe.GetManifestResourceStream("PELNEDOR.PdfFileWriter.dll"))
                            ' Only the underlying stream is copied, so no text decoding happens.
                            ' Disposing the reader also closes the resource stream.
                            outStream.BaseStream.CopyTo(inStream)
                            embeddedBytes = inStream.ToArray()
                        End Using
                    End Using
                    Return Assembly.Load(embeddedBytes)
                End If

                If thisName.Name = "DocumentFormat.OpenXml" Then
                    Dim embeddedBytes As Byte()
                    Using inStream As MemoryStream = New MemoryStream()
                        Using outStream = New StreamReader(thisExe.GetManifestResourceStream("PELNEDOR.DocumentFormat.OpenXml.dll"))
                            outStream.BaseStream.CopyTo(inStream)
                            embeddedBytes = inStream.ToArray()
                        End Using
                    End Using
                    Return Assembly.Load(embeddedBytes)
                End If

                If thisName.Name = "SpreadsheetLight" Then
                    Dim embeddedBytes As Byte()
                    Using inStream As MemoryStream = New MemoryStream()
                        Using outStream = New StreamReader(thisExe.GetManifestResourceStream("PELNEDOR.SpreadsheetLight.dll"))
                            outStream.BaseStream.CopyTo(inStream)
                            embeddedBytes = inStream.ToArray()
                        End Using
                    End Using
                    Return Assembly.Load(embeddedBytes)
                End If

                If thisName.Name = "DocX" Then
                    Dim embeddedBytes As Byte()
                    Using inStream As MemoryStream = New MemoryStream()
                        Using outStream = New StreamReader(thisExe.GetManifestResourceStream("PELNEDOR.DocX.dll"))
                            outStream.BaseStream.CopyTo(inStream)
                            embeddedBytes = inStream.ToArray()
                        End Using
                    End Using
                    Return Assembly.Load(embeddedBytes)
                End If

                If thisName.Name = "Microsoft.VisualBasic.PowerPacks.Vs" Then
                    Dim embeddedBytes As Byte()
                    Using inStream As MemoryStream = New MemoryStream()
                        Using outStream = New StreamReader(thisExe.GetManifestResourceStream("PELNEDOR.Microsoft.VisualBasic.PowerPacks.VS.dll"))
                            outStream.BaseStream.CopyTo(inStream)
                            embeddedBytes = inStream.ToArray()
                        End Using
                    End Using
                    Return Assembly.Load(embeddedBytes)
                End If

                Return Nothing
            Catch ex As Exception
                ' GetManifestResourceStream returns Nothing for an absent resource name, which
                ' makes the StreamReader constructor throw. That exception ends up here and the
                ' resolve is reported as failed.
                Return Nothing
            End Try
        End Function
    End Class
End Namespace
