Namespace JalnoLor
Public Class claseImporteAtexto

    '************** PROGRAMA DE CONVERSION DE IMPORTES A TEXTO ******************

    '*** VARIABLES PUBLICAS QUE SE UTILIZAN EN EL PROGRAMA PRINCIPAL *********
    Public Clase_StrImporte As String
    Public Clase_DblImporte As Double
    Public Clase_StrMoneda As String

    '*** VARIABLES DECLARADAS COMO PRIVADAS ***
    Private StrEntero As String
    Private DblEntero As Double
    Private StrDecimal As String
    Private DblDecimal As Double
    Private BolBanPesos As Boolean
    Private BolBanPesos2 As Boolean
    Private IntLongEntero As Int32
    Private IntLongitud As Int32
    Private IntPosicion1 As Int32
    Private IntPosicion2 As Int32
    Private IntPosicion3 As Int32
    Private StrNum10_15 As String
    Private StrDecimal_100 As String
    Private StrCantidad As String
    Private BolBanMiles As Boolean
    Private StrMonedaSing As String
    Private StrMonedaPlur As String
    Private IntMensaje As Int32


    ''' <summary>
    ''' Outputs are built in Clase_StrImporte from the amount in Clase_DblImporte and the currency
    ''' code in Clase_StrMoneda; set both before calling, since every helper below shares the
    ''' private fields instead of taking parameters.
    ''' </summary>
    Sub Clase_ConvierteImporteAtexto()

        '****************************** PROCEDIMIENTO PARA CONVERTIR IMPORTES A TEXTO ***************************

        Carga_textos()
        Texto_moneda()

        ' Rounds to cents and then drops them, e.g. 12.996 gives Int(1300.1) = 1300, then 1300 /
        ' 100 = 13, so the cents carry into the integer part.
        DblEntero = Int(Int(100 * Clase_DblImporte + 0.5) / 100)
        ' For a non-negative value, Str puts a leading space where the sign goes, and Mid from 2
        ' removes it, e.g. " 13" becomes "13".
        StrEntero = Mid(Str(DblEntero), 2)
        IntLongEntero = Len(StrEntero)

        DblDecimal = Clase_DblImporte - DblEntero
        ' Cents are the rounded total in cents minus the integer part in cents, e.g. 12.34 gives
        ' 1234 - 1200 = 34.
        DblDecimal = Int(100 * Clase_DblImporte + 0.5) - 100 * DblEntero
        StrDecimal = Mid(Str(DblDecimal), 2)

        ' A single cent digit is padded, so 5 cents reads "05".
        If Len(StrDecimal) = 1 Then
            StrDecimal = "0" + StrDecimal
        End If

        If Val(StrDecimal) = 0 Then
            StrDecimal = "00"
        End If

        ' Digit groups are sliced by position out of this "integer.cents" text, e.g. for
        ' "1234567.89" the millions are characters 1..1, the thousands 2..4 and the units 5..7.
        StrCantidad = StrEntero + "." + StrDecimal
        StrDecimal_100 = StrDecimal + "/100"

        ' Amounts of ten or more integer digits (1,000,000,000 and up) show a message and leave
        ' the result empty, without the surrounding parentheses.
        If IntLongEntero > 9 Then
            IntMensaje = 1
            ExhibeMensaje()
            Clase_StrImporte = ""
            Exit Sub
        Else
            If IntLongEntero > 3 Then
                If IntLongEntero > 6 Then
                    StrEntero = Mid(StrCantidad, 1, IntLongEntero - 6)
                    ' BolBanPesos2 True stops Texto_pesos and Texto_peso from appending the
                    ' currency, so only the last group carries it; BolBanPesos True keeps a lone
                    ' "UN" out of the singular form.
                    BolBanPesos = True
                    BolBanPesos2 = True
                    IntLongitud = IntLongEntero - 6
                    Define_texto()
                    ' MILLON is used only when the millions group is the single digit 1, which
                    ' Define_texto leaves in IntPosicion1; e.g. 1,000,000 starts "UN MILLON " but
                    ' 21,000,000 starts "VEINTE Y UN MILLONES ".
                    If IntLongitud <> 1 Then
                        Clase_StrImporte = StrNum10_15 + "MILLONES "
                        Texto_millones()
                    Else
                        If IntPosicion1 = 1 Then
                            Clase_StrImporte = StrNum10_15 + "MILLON "
                            Texto_millones()
                        Else
                            Clase_StrImporte = StrNum10_15 + "MILLONES "
                            Texto_millones()
                        End If
                    End If
                Else
                    ' Four to six integer digits are split into thousands and units.
                    Texto_1000_999999()
                End If
            Else
                ' With both flags False, Define_texto appends the currency itself, e.g. 1 gives
                ' "UN PESO " and 25 gives "VEINTE Y CINCO PESOS ".
                BolBanPesos = False
                BolBanPesos2 = False
                IntLongitud = IntLongEntero
                Define_texto()
                Clase_StrImporte = StrNum10_15 + StrDecimal_100
            End If
        End If

        ' Result example: 25.50 in pesos becomes "(VEINTE Y CINCO PESOS 50/100)".
        Clase_StrImporte = "(" + Clase_StrImporte + ")"

    End Sub
    '*************************************** SUBRUTINAS DECLARADAS COMO PRIVADAS  ****************************************

    Private Sub Define_texto()

        ' Turns the IntLongitud digits (1 to 3) in StrEntero into words in StrNum10_15, taking
        ' units, tens and hundreds into IntPosicion1, IntPosicion2 and IntPosicion3.
        Select Case IntLongitud
            Case 1
                IntPosicion1 = Val(StrEntero)
                If IntPosicion1 = 0 Then
                    StrNum10_15 = "CERO "
                    Texto_pesos()
                Else
                    If IntPosicion1 = 1 Then
                        StrNum10_15 = "UN "
                        Texto_peso()
                    Else
                        StrNum10_15 = Str1_15(IntPosicion1)
                        Texto_pesos()
                    End If
                End If
            Case 2
                IntPosicion2 = Val(Mid(StrEntero, 1, 1))
                IntPosicion1 = Val(Mid(StrEntero, 2, 1))
                Texto_0_9()
            Case 3
                IntPosicion3 = Val(Mid(StrEntero, 1, 1))
                IntPosicion2 = Val(Mid(StrEntero, 2, 1))
                IntPosicion1 = Val(Mid(StrEntero, 3, 1))
                ' A zero hundreds digit, as in the inner group "045", leaves the last two digits
                ' to Texto_0_9.
                If IntPosicion3 > 0 Then
                    If IntPosicion3 > 1 Then
                        If IntPosicion2 > 1 Then
                            Texto_y_un()
                            StrNum10_15 = Str100_900(IntPosicion3) + StrNum10_15
                            Texto_pesos()
                        Else
                            If IntPosicion2 = 0 Then
                                If IntPosicion1 = 0 Then
                                    StrNum10_15 = Str100_900(IntPosicion3)
                                    Texto_pesos()
                                Else
                                    If IntPosicion1 = 1 Then
                                        StrNum10_15 = Str100_900(IntPosicion3) + "UN "
                                        Texto_pesos()
                                    Else
                                        StrNum10_15 = Str100_900(IntPosicion3) + Str1_15(IntPosicion1)
                                        Texto_pesos()
                                    End If
                                End If
                            Else
                                Texto_10_19()
                                StrNum10_15 = Str100_900(IntPosicion3) + StrNum10_15
                                Texto_pesos()
                            End If
                        End If
                    Else
                        If IntPosicion2 > 1 Then
                            Texto_y_un()
                            StrNum10_15 = Str100_900(IntPosicion3) + StrNum10_15
                            Texto_pesos()
                        Else
                            If IntPosicion2 = 0 Then
                                If IntPosicion1 = 0 Then
                                    ' Exactly 100 reads "CIEN"; 101 to 199 use "CIENTO " from the
                                    ' table followed by the rest.
                                    StrNum10_15 = "CIEN "
                                    Texto_pesos()
                                Else
                                    If IntPosicion1 = 1 Then
                                        StrNum10_15 = Str100_900(IntPosicion3) + "UN "
                                        Texto_pesos()
                                    Else
                                        StrNum10_15 = Str100_900(IntPosicion3) + Str1_15(IntPosicion1)
                                        Texto_pesos()
                                    End If
                                End If
                            Else
                                Texto_10_19()
                                StrNum10_15 = Str100_900(IntPosicion3) + StrNum10_15
                                Texto_pesos()
                            End If
                        End If
                    End If
                Else
                    Texto_0_9()
                End If
        End Select

    End Sub

    ''' <summary>
    ''' For 5,000 the first pass gives "CINCO MIL "; the group "000" then makes Texto_0_9 clear
    ''' BolBanMiles, so the text goes straight to "PESOS 00/100", giving "CINCO MIL PESOS 00/100".
    ''' </summary>
    Private Sub Texto_1000_999999()

        StrEntero = Mid(StrCantidad, 1, IntLongEntero - 3)
        BolBanPesos = True
        BolBanPesos2 = True
        IntLongitud = IntLongEntero - 3
        Define_texto()
        Clase_StrImporte = StrNum10_15 + "MIL "

        StrEntero = Mid(StrCantidad, IntLongEntero - 2, 3)
        BolBanPesos2 = False
        ' Set True before each three-digit group; Texto_0_9 turns it False only for an all-zero
        ' group, telling the caller to drop that group's words.
        BolBanMiles = True
        IntLongitud = 3
        Define_texto()
        If BolBanMiles = True Then
            Clase_StrImporte = Clase_StrImporte + StrNum10_15 + StrDecimal_100
        Else
            Clase_StrImporte = Clase_StrImporte + StrMonedaPlur + StrDecimal_100
        End If

    End Sub

    ''' <summary>
    ''' Reads the middle group at positions IntLongEntero-5..IntLongEntero-3; if it is nonzero, it
    ''' adds "... MIL " and then the units. If the middle and the last groups are both zero, it adds
    ''' "DE " + currency, e.g. "DOS MILLONES DE PESOS 00/100".
    ''' </summary>
    Private Sub Texto_millones()

        StrEntero = Mid(StrCantidad, IntLongEntero - 5, 3)
        BolBanPesos2 = True
        BolBanMiles = True
        IntLongitud = 3
        Define_texto()
        If BolBanMiles = True Then
            Clase_StrImporte = Clase_StrImporte + StrNum10_15 + "MIL "
            Texto_Millones2()
        Else
            StrEntero = Mid(StrCantidad, IntLongEntero - 2, 3)
            BolBanPesos2 = False
            BolBanMiles = True
            IntLongitud = 3
            Define_texto()
            If BolBanMiles = False Then
                Clase_StrImporte = Clase_StrImporte + "DE " + StrMonedaPlur + StrDecimal_100
            Else
                ' The middle group was zero but the units are not, e.g. 1,000,005 gives "UN MILLON
                ' CINCO PESOS 00/100"; the units group is converted again there.
                Texto_Millones2()
            End If
        End If

    End Sub

    Private Sub Texto_Millones2()

        StrEntero = Mid(StrCantidad, IntLongEntero - 2, 3)
        BolBanPesos2 = False
        BolBanMiles = True
        IntLongitud = 3
        Define_texto()
        If BolBanMiles = True Then
            Clase_StrImporte = Clase_StrImporte + StrNum10_15 + StrDecimal_100
        Else
            Clase_StrImporte = Clase_StrImporte + StrMonedaPlur + StrDecimal_100
        End If

    End Sub

    ''' <summary>
    ''' Handles the last two digits: tens above 1 go to Texto_y_un, tens of 1 to Texto_10_19, and a
    ''' tens digit of 0 reads the unit alone.
    ''' </summary>
    Private Sub Texto_0_9()

        If IntPosicion2 > 1 Then
            Texto_y_un()
            Texto_pesos()
        Else
            If IntPosicion2 = 0 Then
                If IntPosicion1 = 0 Then
                    ' Only an all-zero group reaches here, so clearing BolBanMiles marks it for
                    ' omission by the thousand and million routines.
                    StrNum10_15 = "CERO "
                    BolBanMiles = False
                    Texto_pesos()
                Else
                    If IntPosicion1 = 1 Then
                        StrNum10_15 = "UN "
                        ' A unit of 1 reads "UN " and takes the singular currency word only when
                        ' BolBanPesos is False.
                        If BolBanPesos = False Then
                            Texto_peso()
                        Else
                            Texto_pesos()
                        End If
                    Else
                        StrNum10_15 = Str1_15(IntPosicion1)
                        Texto_pesos()
                    End If
                End If
            Else
                Texto_10_19()
                Texto_pesos()
            End If
        End If

    End Sub

    Private Sub Texto_10_19()

        ' 10 to 15 come from the table; 16 to 19 are built as "DIEZ Y " + unit, e.g. 17 gives
        ' "DIEZ Y SIETE ".
        Select Case IntPosicion1
            Case 0
                StrNum10_15 = Str1_15(10)
            Case 1
                StrNum10_15 = Str1_15(11)
            Case 2
                StrNum10_15 = Str1_15(12)
            Case 3
                StrNum10_15 = Str1_15(13)
            Case 4
                StrNum10_15 = Str1_15(14)
            Case 5
                StrNum10_15 = Str1_15(15)
            Case Else
                StrNum10_15 = Str1_15(10) + "Y " + Str1_15(IntPosicion1)
        End Select

    End Sub

    ''' <summary>
    ''' Builds tens from 20 to 99: 40 gives "CUARENTA ", 41 gives "CUARENTA Y UN " and 47 gives
    ''' "CUARENTA Y SIETE ".
    ''' </summary>
    Private Sub Texto_y_un()

        If IntPosicion1 = 0 Then
            StrNum10_15 = Str10_90(IntPosicion2)
        Else
            If IntPosicion1 = 1 Then
                StrNum10_15 = Str10_90(IntPosicion2) + "Y UN "
            Else
                StrNum10_15 = Str10_90(IntPosicion2) + "Y " + Str1_15(IntPosicion1)
            End If
        End If

    End Sub


    ''' <summary>
    ''' Appends the plural currency only while BolBanPesos2 is False, which is true only for the
    ''' last or only group.
    ''' </summary>
    Private Sub Texto_pesos()

        If BolBanPesos2 = False Then StrNum10_15 = StrNum10_15 + StrMonedaPlur

    End Sub

    Private Sub Texto_peso()

        If BolBanPesos2 = False Then StrNum10_15 = StrNum10_15 + StrMonedaSing

    End Sub

    ''' <summary>
    ''' Index 0 of each table stays Nothing; the lookups above only index them with values of 1 or
    ''' more.
    ''' </summary>
    Dim Str1_15(15) As String
    Dim Str10_90(9) As String
    Dim Str100_900(9) As String


    ''' <summary>
    ''' Refilled on each conversion, before any lookup.
    ''' </summary>
    Private Sub Carga_textos()

        Str1_15(1) = "UNO "
        Str1_15(2) = "DOS "
        Str1_15(3) = "TRES "
        Str1_15(4) = "CUATRO "
        Str1_15(5) = "CINCO "
        Str1_15(6) = "SEIS "
        Str1_15(7) = "SIETE "
        Str1_15(8) = "OCHO "
        Str1_15(9) = "NUEVE "
        Str1_15(10) = "DIEZ "
        Str1_15(11) = "ONCE "
        Str1_15(12) = "DOCE "
        Str1_15(13) = "TRECE "
        Str1_15(14) = "CATORCE "
        Str1_15(15) = "QUINCE "

        '****** Decenas ******

        Str10_90(1) = "DIEZ "
        Str10_90(2) = "VEINTE "
        Str10_90(3) = "TREINTA "
        Str10_90(4) = "CUARENTA "
        Str10_90(5) = "CINCUENTA "
        Str10_90(6) = "SESENTA "
        Str10_90(7) = "SETENTA "
        Str10_90(8) = "OCHENTA "
        Str10_90(9) = "NOVENTA "

        '****** Centenas ******

        Str100_900(1) = "CIENTO "
        Str100_900(2) = "DOSCIENTOS "
        Str100_900(3) = "TRESCIENTOS "
        Str100_900(4) = "CUATROCIENTOS "
        Str100_900(5) = "QUINIENTOS "
        Str100_900(6) = "SEISCIENTOS "
        Str100_900(7) = "SETECIENTOS "
        Str100_900(8) = "OCHOCIENTOS "
        Str100_900(9) = "NOVECIENTOS "

    End Sub

    ''' <summary>
    ''' Any code other than "P", including an unset one, selects the dollar words.
    ''' </summary>
    Private Sub Texto_moneda()

        If Clase_StrMoneda = "P" Then
            StrMonedaSing = "PESO "
            StrMonedaPlur = "PESOS "
        Else
            StrMonedaSing = "DOLAR "
            StrMonedaPlur = "DOLARES "
        End If

    End Sub

    ''' <summary>
    ''' Only message code 1 produces output.
    ''' </summary>
    Private Sub ExhibeMensaje()

        Select Case IntMensaje

            Case 1

                MessageBox.Show("El importe es mayor a 999,999,999.99", "Importe inválido!", System.Windows.Forms.MessageBoxButtons.OK, System.Windows.Forms.MessageBoxIcon.Exclamation)

        End Select

    End Sub

End Class
End Namespace
