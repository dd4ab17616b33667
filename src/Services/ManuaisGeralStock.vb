Imports ManuaisEscolares.Models

Namespace Services
Partial Public Class ManuaisGeral

    ''' <summary>
    ''' O stock de cada exemplar (ID_ManualEscolarAnoLetivo): as entradas menos as saídas de
    ''' GetManuaisStock, o mesmo valor que GrupoManuaisControlMovimentos.MostraMovimentosManual mostra.
    ''' Os exemplares, os empréstimos e os registos são lidos uma só vez.
    ''' </summary>
    Public Function GetQtStockManuais() As Dictionary(Of Integer, Integer)
        Dim rval As New Dictionary(Of Integer, Integer)
        Dim manuais As List(Of Manual) = GetManuaisEscolares(New List(Of Integer))

        ' Os movimentos de cada exemplar, como GetManuaisStock os junta: os empréstimos e os
        ' registos, estes arrumados como em DevListaMovimentosEntradasSaidasMan.
        Dim movs As New List(Of KeyValuePair(Of Integer, InfoManuaisStock))
        For Each ManAluno As ManuaisAlunos In GetManuaisAlunos()
            Dim idmanual As Integer = ManAluno.Manual.ID_ManualEscolarAnoLetivo
            ' Sem o nome do aluno: só um nome igual à descrição de um registo mudaria a soma.
            movs.Add(New KeyValuePair(Of Integer, InfoManuaisStock)(idmanual, New InfoManuaisStock(idmanual, ManAluno.IdCandidatura, ManAluno.FK_Aluno, "", ManAluno.Data, 0, 0, 0, ManAluno.Devolucao)))
        Next
        Dim DataDefault As New Date(1900, 1, 1)
        For Each Reg As RegEntradaSaidaMan In ListarRegEntradasSaidasMan()
            Dim info As New InfoManuaisStock
            If Reg.TipoMov = "Entrada" Then
                info.QtEntrada = Reg.Quant
                info.Devolucao = Reg.Data
                info.Data = DataDefault
                info.NomeAlunoOuDescricao = "Entrada Manual"
            End If
            If Reg.TipoMov = "Saida" Or Reg.TipoMov = "Saída" Then
                info.QtSaida = Reg.Quant
                info.Data = Reg.Data
                info.Devolucao = DataDefault
                info.NomeAlunoOuDescricao = "Saída Manual"
            End If
            movs.Add(New KeyValuePair(Of Integer, InfoManuaisStock)(Reg.FK_ManualEscolarAnoLetivo, info))
        Next
        Dim movsporexemplar = movs.ToLookup(Function(x) x.Key, Function(x) x.Value)

        ' Os exemplares iguais, com os critérios de ProcuraManuaisIguais, somam os mesmos movimentos.
        For Each man As Manual In manuais
            Dim iguais As List(Of Manual) = manuais.FindAll(Function(x) x.ISBN = man.ISBN And x.Fk_AnoEscolarRef = man.Fk_AnoEscolarRef And x.Fk_AnoEscolar = man.Fk_AnoEscolar And x.IDEscola = man.IDEscola And x.Profissional = man.Profissional And x.Recorrente = man.Recorrente And x.Preco = man.Preco)
            rval(man.ID_ManualEscolarAnoLetivo) = SomaStock(iguais.SelectMany(Function(x) movsporexemplar(x.ID_ManualEscolarAnoLetivo)).ToList)
        Next
        Return rval
    End Function

    ''' <summary>
    ''' As entradas menos as saídas que GetManuaisStock arruma por data: as mesmas datas abertas pela
    ''' mesma ordem, um registo com a sua quantidade em cada data onde fica, um empréstimo com uma
    ''' saída na data, uma entrada na devolução, ou as duas no mesmo dia.
    ''' </summary>
    Private Function SomaStock(movs As List(Of InfoManuaisStock)) As Integer
        Dim DataDefault As New Date(1900, 1, 1)
        Dim datas As New HashSet(Of Date)
        Dim soma As Double = 0
        For Each info As InfoManuaisStock In movs.OrderBy(Function(x) x.Data)
            If Not info.Data = DataDefault Then datas.Add(info.Data)
            If info.Devolucao > info.Data Then datas.Add(info.Devolucao)
            Dim qt As Double = info.QtEntrada - info.QtSaida
            If Not info.Devolucao = info.Data Then
                If datas.Contains(info.Data) Then soma += If(IsRegManual(info), qt, -1)
                If datas.Contains(info.Devolucao) Then soma += If(IsRegManual(info), qt, 1)
            ElseIf datas.Contains(info.Data) And IsRegManual(info) Then
                soma += qt
            End If
        Next
        Return CInt(soma)
    End Function

End Class
End Namespace
