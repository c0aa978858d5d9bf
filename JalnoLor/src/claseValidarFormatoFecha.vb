' Checks that the short date pattern of the current culture is one the program accepts: es-MX must
' use dd/MM/yyyy, en-US must use MM/dd/yyyy, and any other culture may use either. The result is
' exposed through bolAutorizaFecha, which only reflects the last call to ValidaFormatoFecha made
' before it is read. A rejected pattern is reported by a message box when mMet is 0, or by a line
' appended to a log file when mMet is 1.
Imports System

Namespace JalnoLor
Public Class claseValidarFormatoFecha

    Dim strIdioma As String
    Dim strFormatoFecha As String
    Dim strMsgLog As String

    Dim bolAutFecha As Boolean

    Public ReadOnly Property bolAutorizaFecha() As Boolean
        Get
            Return bolAutFecha
        End Get
    End Property

    Public Sub ValidaFormatoFecha()
        ' Reset first so that a failed or unreported check leaves the property False rather than
        ' holding a value from an earlier call.
        bolAutFecha = False

        strIdioma = System.Globalization.CultureInfo.CurrentCulture.Name
        strFormatoFecha = System.Globalization.CultureInfo.CurrentCulture.DateTimeFormat.ShortDatePattern

        ' The culture name and the pattern are compared as exact strings. For example, es-MX with
        ' d/M/yyyy fails, because single-digit day and month tokens do not match dd/MM/yyyy.
        If strIdioma = "es-MX" Then
            If strFormatoFecha = "dd/MM/yyyy" Then
                bolAutFecha = True
            Else
                ' An mMet other than 0 or 1 falls through without any message or log line, still
                ' leaving the property False.
                Select Case mMet
                    Case 0
                        MessageBox.Show("Su opción regional es español." + Chr(13) _
                            + "El formato de fecha " + strFormatoFecha + ", no es permitido." + Chr(13) _
                            + "Modifique el formato de fecha corta a: dd/MM/yyyy," + Chr(13) _
                            + "en configuracion regional y de idioma, para poder operar", _
                            "Error: Formato de fecha no permitido", MessageBoxButtons.OK, MessageBoxIcon.Error)
                        Exit Sub
                    Case 1
                        strMsgLog = "Español: Modifique el formato de fecha corta a: dd/MM/yyyy"
                        Grabar_ErrLog()
                        Exit Sub
                End Select
            End If
        ElseIf strIdioma = "en-US" Then
            If strFormatoFecha = "MM/dd/yyyy" Then
                bolAutFecha = True
            Else
                Select Case mMet
                    Case 0
                        MessageBox.Show("Su opción regional es ingles." + Chr(13) _
                            + "El formato de fecha " + strFormatoFecha + ", no es permitido." + Chr(13) _
                            + "Cambie el formato de fecha corta a: MM/dd/yyyy," + Chr(13) _
                            + "en configuracion regional y de idioma, para poder operar.", _
                            "Error: Formato de fecha no permitido", MessageBoxButtons.OK, MessageBoxIcon.Error)
                        Exit Sub
                    Case 1
                        strMsgLog = "Ingles: Cambie el formato de fecha corta a: MM/dd/yyyy"
                        Grabar_ErrLog()
                        Exit Sub
                End Select
            End If
        Else
            'idioma diferente a español e ingles
            If strFormatoFecha = "dd/MM/yyyy" Or strFormatoFecha = "MM/dd/yyyy" Then
                bolAutFecha = True
            Else
                Select Case mMet
                    Case 0
                        MessageBox.Show("El formato de fecha " + strFormatoFecha + ", no es permitido." + Chr(13) _
                            + "Cambie el formato de fecha corta a: dd/MM/yyyy o MM/dd/yyyy," + Chr(13) _
                            + "en configuracion regional y de idioma, para poder operar.", _
                            "Error: Formato de fecha no permitido", MessageBoxButtons.OK, MessageBoxIcon.Error)
                        Exit Sub
                    Case 1
                        strMsgLog = "Cambie el formato de fecha corta a: dd/MM/yyyy o MM/dd/yyyy"
                        Grabar_ErrLog()
                        Exit Sub
                End Select
            End If
        End If

    End Sub

    ''' <summary>
    ''' Appends one line to the same log file path used by claseValidaUtiKeyDoc, on the drive of the
    ''' current directory. The line is prefixed with an uppercased day-month-year and time stamp.
    ''' </summary>
    Private Sub Grabar_ErrLog()
        Dim SW As System.IO.StreamWriter
        SW = My.Computer.FileSystem.OpenTextFileWriter(Mid(CurDir(), 1, 2) + "\SierraDocs\Pdv\Bitacora_Iar.log", True)
        SW.WriteLine(Format(Now(), "dd-MMM-yyyy" & "  " & "HH:mm:ss" & "  ").ToUpper & strMsgLog)
        SW.Close()
    End Sub

End Class
End Namespace
