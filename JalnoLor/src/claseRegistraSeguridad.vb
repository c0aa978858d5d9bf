' Writes one audit row to IarSeguridad holding user number, user name, date, time, type and
' activity. Callers set the four write-only properties and then call Registra_Seguridad. It fills
' a parameterised INSERT, with each value passed through PreparaStr, and hands it to
' Actualiza_datos to run on a connection built from modstrcnnBDOpe. Failures in either step are
' shown in a message box and are not raised to the caller.
Imports System
Imports Microsoft.Win32
Imports System.Data
Imports System.Data.SqlClient

Namespace JalnoLor
Public Class claseRegistraSeguridad

    Dim strNumeroUsuario As String
    Dim strNombreUsuario As String

    Dim cnnBDOpe As New SqlConnection

    Dim dapSeguridad As New SqlDataAdapter  'Seguridad
    Dim dasSeguridad As New DataSet
    Dim cmdSeguridad As New SqlCommand
    Dim strSeguridad As String

    Dim cmdDatos As New SqlCommand
    Dim strDatos As String

    Public WriteOnly Property NumeroUsuario() As String
        Set(ByVal value As String)
            strNumeroUsuario = value
        End Set
    End Property

    Public WriteOnly Property NombreUsuario() As String
        Set(ByVal value As String)
            strNombreUsuario = value
        End Set
    End Property

    ''' <summary>
    ''' Tipo and Actividad store into strTipo and strActividad, which are not declared in this
    ''' class.
    ''' </summary>
    Public WriteOnly Property Tipo() As String
        Set(ByVal value As String)
            strTipo = value
        End Set
    End Property

    Public WriteOnly Property Actividad() As String
        Set(ByVal value As String)
            strActividad = value
        End Set
    End Property

    Public Sub Registra_Seguridad()

        Dim strFechaHoy As String

        ' The date is sent as text in yyyyMMdd form.
        strFechaHoy = Format(Today.Date, "yyyyMMdd").ToString()
        Try

            ' VALUES has no column list, so the six parameters must follow the table's column
            ' order.
            strSeguridad = "INSERT INTO IarSeguridad VALUES (@NumeroUsuario,@NombreUsuario,@FechaHoy,@HoraHoy,@Tipo,@Actividad)"
            cmdDatos = New SqlCommand()
            ' Calling ToString on a property that was never set throws; the catch below reports it
            ' and nothing is inserted.
            cmdDatos.Parameters.AddWithValue("@NumeroUsuario", PreparaStr(strNumeroUsuario.ToString))
            cmdDatos.Parameters.AddWithValue("@NombreUsuario", PreparaStr(strNombreUsuario.ToString))
            cmdDatos.Parameters.AddWithValue("@FechaHoy", PreparaStr(strFechaHoy))
            ' CStr(TimeOfDay) formats the time with the current culture settings.
            cmdDatos.Parameters.AddWithValue("@HoraHoy", PreparaStr(CStr(TimeOfDay)))
            cmdDatos.Parameters.AddWithValue("@Tipo", PreparaStr(strTipo.ToString))
            cmdDatos.Parameters.AddWithValue("@Actividad", PreparaStr(strActividad.ToString))
            dapSeguridad.InsertCommand = New System.Data.SqlClient.SqlCommand(strSeguridad, cnnBDOpe)
            strDatos = strSeguridad
            Actualiza_datos()
        Catch exc2 As Exception
            MessageBox.Show("Error al registrar seguridad:" & Err.Number & " " & Err.Description, "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
        dapSeguridad.Dispose()

    End Sub

    Private Sub Actualiza_datos()

        Try
            cnnBDOpe.ConnectionString = modstrcnnBDOpe
            ' The connection is opened for each insert and closed and disposed in Finally, even on
            ' failure.
            cnnBDOpe.Open()
            cmdDatos.CommandText = strDatos
            cmdDatos.Connection = cnnBDOpe
            cmdDatos.ExecuteNonQuery()
        Catch exc2 As Exception
            MessageBox.Show("Error al actualizar datos:" & Err.Number & " " & Err.Description, "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
        Finally
            cmdDatos.Dispose()
            cnnBDOpe.Close()
            cnnBDOpe.Dispose()
        End Try

    End Sub

    ''' <summary>
    ''' Trims the value and returns DBNull.Value for blank text, so the column gets NULL instead of
    ''' an empty string.
    ''' </summary>
    Private Function PreparaStr(ByVal strValor As String) As Object

        If strValor.Trim = "" Then
            Return DBNull.Value
        Else
            Return strValor.Trim
        End If

    End Function

End Class
End Namespace
