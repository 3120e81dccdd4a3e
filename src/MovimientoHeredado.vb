' Reads the stock balance of one reference in one warehouse for one month, using a raw SQL query
' run through the dOOdads base entity.
Imports System
Imports System.Data.SqlClient
Imports System.Data.SqlTypes
Public Class MovimientoHeredado
    Inherits MyGeneration.dOOdads.SqlClientEntity
    Public Function CargarKardexSaldosPorBodegaB(ByVal Mes As String, ByVal Referencia As String, ByVal Bodega As String) As Decimal
        'Obtengo los datos para el detalle del kardex contable por bodega
        Dim Consulta As String = "SELECT      (TBLMOVIMIENTOS.SALDOINICIAL + TBLMOVIMIENTOS.COMPRAS + TBLMOVIMIENTOS.ENTRADASESPECIALES)-(TBLMOVIMIENTOS.VENTAS+TBLMOVIMIENTOS.SALIDASESPECIALES) AS SALDO  FROM         TBLPRODUCTOSN INNER JOIN  TBLMOVIMIENTOS ON TBLPRODUCTOSN.REFERENCIA = TBLMOVIMIENTOS.REFERENCIA WHERE MES='" & Replace(Mes, "'", "''") & "' AND TBLMOVIMIENTOS.REFERENCIA='" & Replace(Referencia, "'", "''") & "' AND TBLMOVIMIENTOS.BODEGA='" & Replace(Bodega, "'", "''") & "'"
        ' The query returns SALDOINICIAL + COMPRAS + ENTRADASESPECIALES − (VENTAS +
        ' SALIDASESPECIALES). For example, 100, 40, 5, 30 and 15 give 100. Single quotes in the
        ' inputs are doubled before the values are placed in the text.
        Dim Saldo As Decimal = 0
        Dim objSaldo As Object = MyBase.LoadFromRawSql(Consulta)
        ' When the call returns Nothing, the result stays at 0.
        If objSaldo Is Nothing Then
        Else
            Saldo = Convert.ToDecimal(objSaldo)
        End If
        Return Saldo
    End Function
End Class
