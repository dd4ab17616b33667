' Parte do GalmelioMais.Core.Web: FormBase, a base de todas as janelas (pop-ups) do programa, sobre o Form do
' Visual WebGUI: envio de ficheiros e tarefa em segundo plano. (Sem ID: JEditarManual usa "id" como variável.)
Imports System.IO
Imports System.Threading
Imports Gizmox.WebGUI.Common
Imports GalmelioMais.Core.Shared
Imports SWF = System.Windows.Forms

Namespace GalmelioMais.Core.Web

    Public Class FormBase
        Inherits Gizmox.WebGUI.Forms.Form

        Private _relogio As SWF.Timer
        Private _terminou As Integer
        Private _aoTerminar As Action
        Private _cursorAntes As SWF.Cursor

        ''' <summary>
        ''' Entrega o ficheiro ao utilizador, como uma transferência do browser (ver Downloads). O nome traz a extensão;
        ''' o tipo não é usado.
        ''' </summary>
        Public Sub SendFile(stream As Stream, fileName As String, type As DownloadContentType)
            Using copia As New MemoryStream()
                stream.CopyTo(copia)
                Downloads.Guarda(copia.ToArray(), fileName)
            End Using
        End Sub

        ''' <summary>
        ''' Corre work fora da interface e, quando SetAsyncTaskAsFinished tiver sido chamado, corre onFinished na
        ''' interface (vê-se de interval em interval ms, sem bloquear). caption e state não são usados.
        ''' </summary>
        Public Sub StartAsyncTask(work As Action, onFinished As Action, interval As Integer, caption As String, state As Object)
            PararRelogio()
            Interlocked.Exchange(_terminou, 0)
            _aoTerminar = onFinished
            _cursorAntes = Cursor
            Cursor = SWF.Cursors.WaitCursor

            _relogio = New SWF.Timer()
            _relogio.Interval = Math.Max(1, interval)
            AddHandler _relogio.Tick, AddressOf VerSeTerminou

            Dim trabalho As New Thread(Sub()
                                           WebHost.EnsureContext()
                                           Try
                                               If work IsNot Nothing Then work()
                                           Catch
                                               ' Uma falha não pode deixar a janela à espera para sempre.
                                               SetAsyncTaskAsFinished()
                                           End Try
                                       End Sub)
            trabalho.IsBackground = True
            _relogio.Start()
            trabalho.Start()
        End Sub

        ''' <summary>Marca a tarefa de StartAsyncTask como terminada (pode ser chamado de qualquer thread).</summary>
        Public Sub SetAsyncTaskAsFinished()
            Interlocked.Exchange(_terminou, 1)
        End Sub

        Private Sub VerSeTerminou(sender As Object, e As EventArgs)
            If Interlocked.CompareExchange(_terminou, 0, 0) = 0 Then Return
            PararRelogio()
            If IsDisposed Then Return
            Cursor = If(_cursorAntes, SWF.Cursors.Default)
            Dim acao As Action = _aoTerminar
            _aoTerminar = Nothing
            If acao IsNot Nothing Then acao()
        End Sub

        Private Sub PararRelogio()
            If _relogio Is Nothing Then Return
            _relogio.Stop()
            RemoveHandler _relogio.Tick, AddressOf VerSeTerminou
            _relogio.Dispose()
            _relogio = Nothing
        End Sub

        Protected Overrides Sub Dispose(disposing As Boolean)
            If disposing Then PararRelogio()
            MyBase.Dispose(disposing)
        End Sub

    End Class

End Namespace
