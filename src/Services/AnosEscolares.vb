' Reads school-year names from the NomeAnoEscolar table through SubSonic and narrows them in
' memory to fixed sets of primary keys. The acores flag picks one of two key sets for a list. A
' separate key-to-label dictionary feeds a reverse dictionary from a label's leading number back
' to the key, and every call queries the table again.
Imports GalmelioDal
Imports GalmelioDal.DALIDENT
Imports SubSonic
Imports System.Linq
Imports GalmelioMais.Core.Extensions
Namespace Services
Public Class AnosEscolares

    ''' <summary>
    ''' Retorna uma collection de anos escolares da tabela NomeAnoEscolar
    ''' </summary>
    Public Function DaListaAnosEscolares(ByVal acores As Boolean) As List(Of GalmelioDal.DALIDENT.NomeAnoEscolar)


        ' Loads the whole table; the filtering below happens in memory afterwards.
        Dim lista As List(Of GalmelioDal.DALIDENT.NomeAnoEscolar) = DB.Select.From(DALIDENT.NomeAnoEscolar.Schema).ExecuteAsCollection(Of NomeAnoEscolarCollection).GetList

        ' Both Boolean keys are added, so the lookup by acores always finds a set. False keeps 17
        ' plus the keys from Utils.ForXtoY(24, 38), and True keeps the keys from ForXtoY(18, 23)
        ' and ForXtoY(42, 45).
        Dim filtroNiveisAno As New Dictionary(Of Boolean, List(Of Integer))
        filtroNiveisAno.Add(False, Utils.ForXtoY(24, 38).Concat({17}).ToList)
        filtroNiveisAno.Add(True, Utils.ForXtoY(18, 23).Concat(Utils.ForXtoY(42, 45)).ToList)

        lista.RemoveAll(Function(x) Not filtroNiveisAno(acores).Contains(x.pk_NomeAnoEscolar))

        Return lista


    End Function

    Public Function DaDicionarioAnosEscolares() As Dictionary(Of Integer, String)

        Dim lista As List(Of GalmelioDal.DALIDENT.NomeAnoEscolar) = DB.Select.From(DALIDENT.NomeAnoEscolar.Schema).ExecuteAsCollection(Of NomeAnoEscolarCollection).GetList


        ' The kept keys are 1–16, 18–23, 42–45 and 47–62; every other row is dropped before labels
        ' are built.
        Dim anosValidos As New List(Of Integer)({1, 2, 3, 4, 5, 6, 7,
                                                8, 9, 10, 11, 12, 13, 14,
                                                15, 16, 18, 19, 20, 21, 22,
                                                23})
        anosValidos.AddRange({42, 43, 44, 45, 47, 48, 49, 50, 51, 52, 53, 54, 55, 56, 57, 58, 59, 60, 61, 62})
        lista.RemoveAll(Function(x) Not anosValidos.Contains(x.pk_NomeAnoEscolar))


        Dim dic As New Dictionary(Of Integer, String)

        For Each nomeAno As NomeAnoEscolar In lista

            Dim designacao As String = nomeAno.NomeAbreviadoParaTurma
            ' Rows whose Fk_NivelEnsino is 5 or less use the full Designacao; higher levels use
            ' NomeAbreviadoParaTurma. Example: a row with Fk_NivelEnsino 3 is labelled by
            ' Designacao.
            If nomeAno.Fk_NivelEnsino <= 5 Then
                designacao = nomeAno.Designacao

            End If
            ' A key that appears twice keeps its first label, and Dictionary.Add cannot throw on
            ' the repeat.
            If Not dic.ContainsKey(nomeAno.pk_NomeAnoEscolar) Then
                dic.Add(nomeAno.pk_NomeAnoEscolar, designacao)
            End If

        Next

        Return dic


    End Function

    ''' <summary>
    ''' Reverse lookup from the year number to key, over the years DaDicionarioAnosEscolares shows.
    ''' The number is the label's leading digits ("7.º ano" gives "7"), as the import reads it.
    ''' When two years share a number, only the first one is kept.
    ''' </summary>
    Public Function DaDicionarioAnosEscolaresIds() As Dictionary(Of String, Integer)

        Dim dic As New Dictionary(Of String, Integer)

        ' Builds on DaDicionarioAnosEscolares, so it sees only those kept keys and labels and
        ' repeats that query.
        For Each par As KeyValuePair(Of Integer, String) In Me.DaDicionarioAnosEscolares()

            Dim numero As String = System.Text.RegularExpressions.Regex.Match(par.Value, "^\d+").Value

            ' Labels that start without digits produce no entry.
            If numero <> "" AndAlso Not dic.ContainsKey(numero) Then
                dic.Add(numero, par.Key)
            End If


        Next

        Return dic


    End Function
End Class
End Namespace
