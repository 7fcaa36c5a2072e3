Imports System.IO
Imports System.Runtime.Serialization
Imports System.Runtime.Serialization.Formatters.Binary
Imports System.Windows.Forms
Imports System.Xml.Serialization

Namespace Sys
    Public Class FIOsn
        Private Sub New()

        End Sub
        ''' <summary>
        ''' Outcome of the dialog-driven save and open methods. OK means the file operation
        ''' succeeded. Miss means a file was chosen but serialization failed or produced Nothing.
        ''' Cancel means the dialog closed without OK.
        ''' </summary>
        Public Enum FileSOResult
            OK = 0
            Miss = 1
            Cancel = 2
        End Enum

        ''' <summary>
        ''' Shows the save dialog and hands the chosen path to the path overload; only
        ''' DialogResult.OK leads to a write.
        ''' </summary>
        Shared Overloads Function SaveToBinaryFile( _
            ByVal obj As Object, _
            ByRef sfDlg As SaveFileDialog _
        ) As FileSOResult

            If sfDlg.ShowDialog() = DialogResult.OK Then
                If FIOsn.SaveToBinaryFile(obj, sfDlg.FileName) Then
                    Return FileSOResult.OK
                Else
                    Return FileSOResult.Miss
                End If
            End If
            Return FileSOResult.Cancel
        End Function

        Shared Overloads Function SaveToBinaryFile( _
            ByVal obj As Object, _
            ByVal fullPath As String _
        ) As Boolean

            ' FileMode.Create replaces any existing file. The stream is opened outside the Try, so
            ' errors on the path itself, such as a missing folder or denied access, reach the
            ' caller as exceptions instead of becoming False.
            Using fStream As New FileStream( _
                fullPath, _
                FileMode.Create, _
                FileAccess.Write _
            )
                Dim Formatter As New BinaryFormatter()
                Try
                    ' Any serialization exception, for example a type in the graph that is not
                    ' marked serializable, is returned as False.
                    Formatter.Serialize(fStream, obj)
                    Return True
                Catch ex As Exception
                    Return False
                Finally
                    fStream.Close()
                End Try
            End Using

        End Function

        ''' <summary>
        ''' The deserialized object comes back through result. A file whose content deserializes to
        ''' Nothing is reported as Miss, the same as a failed read.
        ''' </summary>
        Shared Overloads Function OpenFromBinaryFile( _
            ByRef ofDlg As OpenFileDialog, _
            ByRef result As Object _
        ) As FileSOResult

            If ofDlg.ShowDialog() = DialogResult.OK Then
                ' Delegates to the one-argument overload, which reads the FileName the user has
                ' just chosen.
                result = FIOsn.OpenFromBinaryFile(ofDlg)
                If result IsNot Nothing Then
                    Return FileSOResult.OK
                Else
                    Return FileSOResult.Miss
                End If
            End If

            Return FileSOResult.Cancel

        End Function

        ''' <summary>
        ''' Reads the file named by the dialog's current FileName without showing the dialog, so
        ''' FileName must already hold a path. A missing file throws from the FileStream constructor
        ''' rather than returning Nothing.
        ''' </summary>
        Shared Overloads Function OpenFromBinaryFile( _
            ByRef ofdlg As OpenFileDialog _
        ) As Object

            Using fstream As New FileStream( _
                ofdlg.FileName, _
                FileMode.Open, _
                FileAccess.Read _
            )
                Dim Formatter As New BinaryFormatter()
                Try
                    ' Returns the object graph typed as Object, so callers cast it to the type
                    ' they expect. Any deserialization error yields Nothing.
                    Return Formatter.Deserialize(fstream)
                Catch ex As Exception
                    Return Nothing
                Finally
                    fstream.Close()
                End Try
            End Using

        End Function

        ''' <summary>
        ''' Same dialog flow as the binary save, producing OK, Miss or Cancel.
        ''' </summary>
        Shared Overloads Function SaveToXmlFile( _
            ByVal obj As Object, _
            ByVal sfDlg As SaveFileDialog _
        ) As FileSOResult

            If sfDlg.ShowDialog() = DialogResult.OK Then
                If FIOsn.SaveToXmlFile(obj, sfDlg.FileName) Then
                    Return FileSOResult.OK
                Else
                    Return FileSOResult.Miss
                End If
            End If
            Return FileSOResult.Cancel

        End Function

        Shared Overloads Function SaveToXmlFile( _
            ByVal obj As Object, _
            ByVal fullPath As String _
        ) As Boolean

            ' The serializer is built from obj's runtime type, so obj must not be Nothing, and
            ' reading the file back needs that same type passed to OpenFromXmlFile. A type
            ' XmlSerializer cannot handle throws here, outside the Try.
            Dim Serializer As New XmlSerializer(obj.GetType)
            ' FileMode.Create with default access replaces any existing file. As with the binary
            ' save, errors opening the path are not turned into False.
            Using fstream As New FileStream( _
                fullPath, _
                FileMode.Create _
            )

                Try
                    Serializer.Serialize(fstream, obj)
                    Return True
                Catch ex As Exception
                    Return False
                Finally
                    fstream.Close()
                End Try
            End Using

        End Function

        ''' <summary>
        ''' Same flow as the binary open, but typ tells the serializer which root type to expect.
        ''' result is Nothing on Miss and is left unassigned on Cancel.
        ''' </summary>
        Overloads Shared Function OpenFromXmlFile( _
            ByRef ofDlg As OpenFileDialog, _
            ByVal typ As Type, _
            ByRef result As Object _
        ) As FileSOResult

            If ofDlg.ShowDialog() = DialogResult.OK Then
                result = FIOsn.OpenFromXmlFile(ofDlg, typ)
                If result IsNot Nothing Then
                    Return FileSOResult.OK
                Else
                    Return FileSOResult.Miss
                End If
            End If

            Return FileSOResult.Cancel

        End Function

        Overloads Shared Function OpenFromXmlFile( _
            ByRef ofDlg As OpenFileDialog, _
            ByVal typ As Type _
        ) As Object

            ' Constructed before the file is opened, so an unsupported typ throws here and never
            ' reaches the Try below.
            Dim Serializer As New XmlSerializer(typ)
            Using fstream As New FileStream( _
                ofDlg.FileName, _
                FileMode.Open _
            )

                Try
                    ' Malformed XML, or a root element that does not match typ, raises an
                    ' exception that this method returns as Nothing.
                    Return Serializer.Deserialize(fstream)
                Catch ex As Exception
                    Return Nothing
                Finally
                    fstream.Close()
                End Try
            End Using

        End Function
    End Class
End Namespace
