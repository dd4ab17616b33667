' Holds one assignment of a Manual, with its registration number, dates, amount, status id, flags
' and foreign keys. Neither constructor sets FK_Aluno, FK_Turma or FK_Ano, so callers set these
' through the properties.
Namespace Models
    Public Class ManuaisAlunos

        Public Property IdManualAluno As Integer
        Public Property NRegisto As Integer
        Public Property Data As DateTime
        Public Property Manual As Manual
        Public Property Turma As String
        Public Property IdEstado As Integer
        Public Property Valor As Double
        Public Property Subsidio As Boolean
        Public Property Devolucao As DateTime
        Public Property IdCandidatura As Integer
        Public Property FK_ManualEscolarAnoLetivo As Integer
        Public Property FK_Aluno As Integer
        Public Property FK_Turma As Integer
        Public Property FK_Ano As Integer
        Public Property Bolsa As Boolean

        ''' <summary>
        ''' Bolsa is declared ByRef but only read here, so the caller's variable is never changed.
        ''' </summary>
        Public Sub New(idmanualaluno As Integer, nregisto As Integer, data As DateTime, manual As Manual, turma As String, idestado As Integer,
                       valor As Double, subsidio As Boolean, devolucao As DateTime, idcandidatura As Integer, idManualEscolarAnoLetivo As Integer, ByRef Bolsa As Boolean)
            Me.IdManualAluno = idmanualaluno
            Me.NRegisto = nregisto
            Me.Data = data
            Me.Manual = manual
            Me.Turma = turma
            Me.IdEstado = idestado
            Me.Valor = valor
            Me.Subsidio = subsidio
            Me.Devolucao = devolucao
            Me.IdCandidatura = idcandidatura
            Me.FK_ManualEscolarAnoLetivo = idManualEscolarAnoLetivo
            Me.Bolsa = Bolsa
        End Sub

        ''' <summary>
        ''' Shorter form that takes ids, dates and the Manual; Turma, IdEstado, Valor, Subsidio,
        ''' IdCandidatura and Bolsa stay at the defaults a new object starts with.
        ''' </summary>
        Public Sub New(idmanualaluno As Integer, nregisto As Integer, data As DateTime, manual As Manual, devolucao As DateTime, idManualEscolarAnoLetivo As Integer)
            Me.IdManualAluno = idmanualaluno
            Me.NRegisto = nregisto
            Me.Data = data
            Me.Manual = manual
            Me.Turma = Turma
            Me.IdEstado = IdEstado
            Me.Valor = Valor
            Me.Subsidio = Subsidio
            Me.Devolucao = devolucao
            Me.IdCandidatura = IdCandidatura
            Me.FK_ManualEscolarAnoLetivo = idManualEscolarAnoLetivo
        End Sub
    End Class
End Namespace
