' Queries the school-group tables through SubSonic: teaching levels per group, group keys for one
' school, and group key-to-name pairs. The active-only options add an Activa <> 0 condition to the
' same SQL query instead of filtering the results afterwards.
Imports GalmelioDal
Imports GalmelioDal.DALIDENT
Imports SubSonic
Imports System.Linq
Imports GalmelioMais.Core.Extensions
Imports GalmelioMais.Core.Extensions.Data

Namespace Services
Public Class Escolas

    ''' <summary>
    ''' Groups EscolasAgrupamentoNivelEnsino rows by Fk_EscolaAgrupamento and appends each
    ''' Fk_NivelEnsino to that group's list. Example: rows (5,1), (5,2), (7,3) give {5: [1, 2], 7:
    ''' [3]}. A group with no rows gets no key.
    ''' </summary>
    Public Function DaListaNiveisEnsinoEscolasAgrupamento(ByVal pksEscAgrp As List(Of Integer)) As Dictionary(Of Integer, List(Of Integer))

        Dim retVal As New Dictionary(Of Integer, List(Of Integer))

        Dim niveis As EscolasAgrupamentoNivelEnsinoCollection = DB.Select.From(EscolasAgrupamentoNivelEnsino.Schema).Where(EscolasAgrupamentoNivelEnsino.Columns.Fk_EscolaAgrupamento).In(pksEscAgrp).ExecuteAsCollection(Of EscolasAgrupamentoNivelEnsinoCollection)

        For Each niv As EscolasAgrupamentoNivelEnsino In niveis

            If retVal.ContainsKey(niv.Fk_EscolaAgrupamento) Then

                retVal(niv.Fk_EscolaAgrupamento).Add(niv.Fk_NivelEnsino)

            Else


                retVal.Add(niv.Fk_EscolaAgrupamento, {niv.Fk_NivelEnsino}.ToList)


            End If

        Next

        Return retVal

    End Function

    ''' <summary>
    ''' Devolve o id da escola Agrupamento qunado nao é uma escola constituente
    ''' </summary>
    Public Function DaListaIdsEscolaAgrupamento(ByVal pkEscola As Int32, ByVal soactivo As Boolean) As List(Of Integer)


        ' Selects the group rows whose Fk_Escola equals pkEscola; when soactivo is set, Activa <>
        ' 0 is appended to the same query.
        Dim q As SqlQuery = DB.Select.From(EscolasAgrupamento.Schema).Where(EscolasAgrupamento.Columns.Fk_Escola).IsEqualTo(pkEscola)

        If (soactivo) Then
            q.And(EscolasAgrupamento.Columns.Activa).IsNotEqualTo(0)

        End If

        Dim tabresultados As DataTable = q.ExecuteDataSet.Tables(0)

        Dim ret As New List(Of Integer)

        For Each resultado As DataRow In tabresultados.Rows

            ' Reads Pk_EscolaAgrupamento from each row through the Try extension, with 0 as its
            ' fallback argument, keeping the rows' order. No matching rows gives an empty list.
            ret.Add(resultado.Try(EscolasAgrupamento.Columns.Pk_EscolaAgrupamento, 0))

        Next

        Return ret

    End Function

    ''' <summary>
    ''' Both branches select the group key and NomeEscola, with DISTINCT written into the first
    ''' column name, then convert the table into a key-to-name dictionary. The active-only branch
    ''' differs only by the Activa &lt;&gt; 0 condition.
    ''' </summary>
    Public Function DaDicIdNomeEscolaAgrupamento(ByVal SoEscolasAtivas As Boolean) As Dictionary(Of Integer, String)

        If (SoEscolasAtivas) Then
            Return DB.Select({"DISTINCT " & EscolasAgrupamento.Columns.Pk_EscolaAgrupamento, EscolasAgrupamento.Columns.NomeEscola}).From(EscolasAgrupamento.Schema).Where(EscolasAgrupamento.Columns.Activa).IsNotEqualTo(0).ExecuteDataSet.Tables(0).ToDictionary(Of Int32, String)(EscolasAgrupamento.Columns.Pk_EscolaAgrupamento, EscolasAgrupamento.Columns.NomeEscola)

        End If


        Return DB.Select({"DISTINCT " & EscolasAgrupamento.Columns.Pk_EscolaAgrupamento, EscolasAgrupamento.Columns.NomeEscola}).From(EscolasAgrupamento.Schema).ExecuteDataSet.Tables(0).ToDictionary(Of Int32, String)(EscolasAgrupamento.Columns.Pk_EscolaAgrupamento, EscolasAgrupamento.Columns.NomeEscola)

    End Function

End Class
End Namespace
