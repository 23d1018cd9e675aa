' Fills the payroll Emisor node of nomina, reusing an existing one so repeated calls overwrite its
' fields, and builds an EntidadSNCF block only when a resource-origin code is given.
Imports System.Xml.Serialization

Partial Public Class CFDI40


    '---------------------------------------------------------------------------
    '       METODOS NOMINA V 1.2  30 JUN 2017
    '---------------------------------------------------------------------------

    Public Sub nominaEmisor(curp As String, RegistroPatronal As String,
                                RFCPatronOrigen As String, Optional origenRecurso As String = "", Optional montoRecursos As Decimal = 0) 'Requerido
        ' Creating Emisor only when absent keeps values set by earlier calls.
        If (nomina.Emisor Is Nothing) Then
            nomina.Emisor = New NominaEmisor
        End If

        nomina.Emisor.Curp = Ad(curp)
        nomina.Emisor.RegistroPatronal = Ad(RegistroPatronal)
        nomina.Emisor.RfcPatronOrigen = Ad(RFCPatronOrigen)

        ' A blank origin leaves EntidadSNCF untouched; otherwise a fresh one replaces it on every
        ' call.
        If Not String.IsNullOrEmpty(origenRecurso.Trim()) Then
            nomina.Emisor.EntidadSNCF = New NominaEmisorEntidadSNCF()

            ' Codes are compared trimmed and lowercased, so " IM " selects IM.
            If origenRecurso.Trim().ToLower() = "if" Then
                nomina.Emisor.EntidadSNCF.MontoRecursoPropioSpecified = False
                nomina.Emisor.EntidadSNCF.OrigenRecurso = c_OrigenRecurso.IF
            End If

            If origenRecurso.Trim().ToLower() = "im" Then
                nomina.Emisor.EntidadSNCF.OrigenRecurso = c_OrigenRecurso.IM
                ' Only IM flags and sets MontoRecursoPropio, e.g. montoRecursos 1500 is stored; IF
                ' and IP leave the flag False and set no amount.
                nomina.Emisor.EntidadSNCF.MontoRecursoPropioSpecified = True
                nomina.Emisor.EntidadSNCF.MontoRecursoPropio = montoRecursos
            End If

            If origenRecurso.Trim().ToLower() = "ip" Then
                nomina.Emisor.EntidadSNCF.OrigenRecurso = c_OrigenRecurso.IP
                nomina.Emisor.EntidadSNCF.MontoRecursoPropioSpecified = False
            End If
        End If

    End Sub


End Class
