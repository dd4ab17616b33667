' Records an audit entry for one of two programs, chosen by TipoPrograma. Both constructors keep
' the log data, caller IP and user, and serialize the DadosLog to JSON at once with ServiceStack.
' SaveLog then routes to the SASE or ALUNOS writer, which copies those values into the matching
' data-layer Log and saves it.
Imports ServiceStack.Text

Namespace Services
	Public Class ManuaisLog
		Private Ip As String
		Private User As String
		Private Prog As TipoPrograma
		Private MsgLog As Models.DadosLog
		Private MsgLogJSON As String

		Private AnoEconomico As Integer
		Private AnoLetivo As String
		Private IdTabela As Integer

		Public Sub New(Programa As TipoPrograma, MsgLog As Models.DadosLog, AnoEconomico As Integer, AnoLetivo As String, Ip As String, User As String)


			Prog = Programa
			Me.Ip = Ip
			Me.User = User
			Me.MsgLog = MsgLog
			' The JSON is taken here, so later edits to MsgLog reach the SASE fields, which are
			' read at save time, but not the ALUNOS description.
			MsgLogJSON = MsgLog.ToJson
			Me.AnoEconomico = AnoEconomico
			Me.AnoLetivo = AnoLetivo
			' Without a table id, a SASE entry is saved with Fk_TabelaRegisto 0.
			IdTabela = 0

		End Sub

		Public Sub New(Programa As TipoPrograma, IdTabela As Integer, MsgLog As Models.DadosLog, AnoEconomico As Integer, AnoLetivo As String, Ip As String, User As String)
			Prog = Programa
			Me.Ip = Ip
			Me.User = User
			Me.MsgLog = MsgLog
			MsgLogJSON = MsgLog.ToJson
			Me.AnoEconomico = AnoEconomico
			Me.AnoLetivo = AnoLetivo
			Me.IdTabela = IdTabela

		End Sub

		Private Sub SaveLogSASE(DescricaoLog As String)
			Try
				Dim NewLog As New GalmelioDal.DALSASE.Log(0)
				NewLog.DescricaoLog = DescricaoLog
				NewLog.Fk_TabelaRegisto = IdTabela
				NewLog.ValorInicial = MsgLog.ValorInicial
				NewLog.Alteracoes = MsgLog.Alteracoes
				NewLog.AnoEconomcio = AnoEconomico
				NewLog.AnoLetivo = AnoLetivo
				NewLog.NomeFicheiro = MsgLog.NomeFicheiro
				NewLog.Ficheiro = MsgLog.Ficheiro
				' The SASE record names its saver as the IP and the user joined by " » ".
				Dim Utilizador As String = Ip & " » " & User
				NewLog.Save(Utilizador)
			Catch ex As Exception

			End Try
		End Sub

		Private Sub SaveLogAlunos(DescricaoLog)
			Try

				Dim _Log As New GalmelioDal.DALENSINOBASICO.Log
				_Log.Ip = Ip
				_Log.Tipo = DescricaoLog
				_Log.Descricao = MsgLogJSON
				_Log.Ficheiro = MsgLog.Ficheiro
				_Log.NomeFicheiro = MsgLog.NomeFicheiro
				_Log.Save(User)

			Catch ex As Exception

			End Try
		End Sub


		Public Sub SaveLog(DescricaoLog As String)
			' A program value that matches neither branch saves nothing.
			If Prog = TipoPrograma.SASE Then
				Me.SaveLogSASE(DescricaoLog)
			ElseIf Prog = TipoPrograma.ALUNOS Then
				Me.SaveLogAlunos(DescricaoLog)
			End If
		End Sub


	End Class


	Public Enum TipoPrograma
		SASE
		ALUNOS
	End Enum
End Namespace
