Option Strict Off
Option Explicit On
Namespace JalnoLor
''' <summary>
''' Shows in the viewer the Crystal report that modRep names. The screen that prints leaves
''' everything here in Module1 before ShowDialog: the rows in modDataView and the heading values
''' (modFiltros, modFecVta, modPorc, modAju, modVnc, modDecIva, modIvaVnc, mTipRep, mStaPv ...).
''' Each report gets every parameter its class declares, by name.
''' </summary>
Public Class frmIar_ImpReportes

    Public Sub New()
        MyBase.New()

        'El Diseñador de Windows Forms requiere esta llamada.
        InitializeComponent()

    End Sub

    Dim rptReporte As CrystalDecisions.CrystalReports.Engine.ReportDocument
    Dim strFiltro As String

    Private Sub frmIar_ImpReportes_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' The sale screens send their filter line in modFiltros; the catalogs keep theirs in
        ' modStrFiltro.
        strFiltro = modFiltros
        Select Case modRep
            Case 1 : rptReporte = New cyrTabRef
            Case 2 : rptReporte = New cyrCec : strFiltro = modStrFiltro
            Case 3 : rptReporte = New cyrTerminalesPos : strFiltro = modStrFiltro
            Case 4, 46 : rptReporte = New cyrVtaPluPos
            Case 5
                ' Report 5 with mRep 2 is the catalog of currencies, otherwise the sale by location.
                ' mRep is spent here, so the next report 5 is the sale again.
                If mRep = 2 Then
                    rptReporte = New cyrCatMon : strFiltro = modStrFiltro
                Else
                    rptReporte = New cyrVtaPluPos2
                End If
                mRep = 0
            Case 6 : rptReporte = New cyrVtaPluAlm
            Case 7 : rptReporte = New cyrVtaPluAlm2
            Case 8, 17, 18, 32, 33 : rptReporte = New cyrVtaAlmTip3
            Case 9 : rptReporte = New cyrAlmacen : strFiltro = modStrFiltro
            Case 10 : rptReporte = New cyrCuaInsPos
            Case 11 : rptReporte = New cyrCuaInsLoc
            Case 12 : rptReporte = New cyrCuaInsAlm
            Case 13 : rptReporte = New cyrCuaInsIns
            Case 14, 19, 20 : rptReporte = New cyrVtaLocaTip
            Case 15 : rptReporte = New cyrLocalizaciones : strFiltro = modStrFiltro
            Case 16 : rptReporte = New cyrAju
            Case 21, 23 : rptReporte = New cyrAnvDiaTot
            Case 22, 28 : rptReporte = New cyrAnvDiaTotPer
            Case 24, 26 : rptReporte = New cyrAnvDiaLoc
            Case 25, 29 : rptReporte = New cyrVtaAlmTip
            Case 27 : rptReporte = New cyrAltoMov
            Case 30 : rptReporte = New cyrVtaAlmTip2
            Case 31 : rptReporte = New cyrAju
            Case 34 : rptReporte = New cyrSeguridad
            Case 37 : rptReporte = New cyrFugAnuTot
            Case 38 : rptReporte = New cyrFugAnuTot2
            Case 39 : rptReporte = New cyrConCtoJus
            Case 41 : rptReporte = New cyrCuentas3
            Case 44 : rptReporte = New cyrPlus : strFiltro = modStrFiltro
            Case 47 : rptReporte = New cyrCuaIns
            Case 48 : rptReporte = New cyrCyd
            Case 51 : rptReporte = New cyrZonas : strFiltro = modStrFiltro
            Case 55 : rptReporte = New cyrCatSat : strFiltro = modStrFiltro
            Case 91 : rptReporte = New cyrUsuarios : strFiltro = modStrFiltro
        End Select
        If rptReporte Is Nothing Then Exit Sub

        rptReporte.SetDataSource(modDataView)
        ' The Parameter_ properties of the report class name its parameters in the .rpt order.
        For Each proParametro As System.Reflection.PropertyInfo In rptReporte.GetType.GetProperties
            If proParametro.Name.StartsWith("Parameter_") Then
                rptReporte.SetParameterValue(Mid(proParametro.Name, 11), Valor_Parametro(Mid(proParametro.Name, 11)))
            End If
        Next
        crvReporte.ReportSource = rptReporte
    End Sub

    Private Function Valor_Parametro(ByVal strNombre As String) As Object
        Select Case strNombre
            Case "NombreEmpresa" : Return modNombreEmpresa
            Case "Tipo" : Return mTipRep
            Case "Grupo" : Return modGpo
            Case "NombreGrupo" : Return modNomGpo
            Case "Sup" : Return mSup
            Case "Cat" : Return mCat
            Case "Sub" : Return mSub
            Case "Plu" : Return mPlu
            Case "Filtro" : Return strFiltro
            Case "Porc" : Return modPorc
            Case "FecVta" : Return modFecVta
            Case "Aju" : Return modAju
            Case "Vnc" : Return modVnc
            Case "Iva" : Return modDecIva
            Case "IvaVnc" : Return modIvaVnc
            Case "StaPv" : Return mStaPv
            Case "VtaNeta" : Return modVtaNeta
            Case "Costo" : Return modCosto
            Case "VtaBru", "VtaBruta" : Return modVtaBruta
            Case "TotCob", "Cobrado" : Return modTotCob
            Case "VnetVnc" : Return modNetVnc
            Case "VtaBruCiva" : Return mVtaBruCiva
            Case "CortDescCiva" : Return mCortDescCiva
            Case "VtaNetCiva" : Return mVtaNetCiva
            Case "IvaVtaNet" : Return mIvaVtaNet
            Case "VtaNetSiva" : Return mVtaNetSiva
            Case "IvaVtaBru" : Return mIvaVtaBru
            Case "IvaCortDesc" : Return mIvaCortDesc
            Case "VtaAB" : Return mVtaAB
        End Select
        Return ""
    End Function
End Class
End Namespace
