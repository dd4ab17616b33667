' Groups textbook rows (Manual) that share an ISBN and reference school year into InfoGrupo
' objects and then filters those groups for display. The constructor sorts the rows by AnoLetivo,
' newest first. AgrupaManuaisISBN_Ano must then run to fill ListaAgrupada, and the
' Filtrar/ExcluirIds methods read it. Each group keeps its original rows in DefaultList and
' exposes a working view in ListaManuais. Every outer filter overwrites that view in place, so the
' groups' state carries over from one filter call to the next.
Imports GalmelioMais.Core.Extensions.Collections
Namespace Models
    Public Class ManuaisAgrupados

        Private Manuais As List(Of Manual)

        ''' <summary>
        ''' One group: the representative row (LinhaPrincipal), its full list, the current filtered
        ''' view and a de-duplicated list used for stock totals.
        ''' </summary>
        Public Class InfoGrupo
            Public Property LinhaPrincipal As Manual
            Public Property ListaManuais As List(Of Manual)
            Private ListaManuaisAtivos As List(Of Manual)
            Private ListaManuaisInativos As List(Of Manual)
            ''' <summary>
            ''' Keeps the list as received, before the Nothing check; the filter methods read from
            ''' it, so ListaManuais can be narrowed again and again without losing rows.
            ''' </summary>
            Private DefaultList As List(Of Manual)
            Public Property ListaManuaisAgrupada As List(Of Manual)
            Public Sub New(Man As Manual, Lista As List(Of Manual))
                LinhaPrincipal = Man
                ListaManuais = Lista
                DefaultList = ListaManuais
                If ListaManuais Is Nothing Then
                    ListaManuais = New List(Of Manual)
                End If

                ListaManuaisAgrupada = New List(Of Manual)

                If ListaManuaisAtivos Is Nothing Then
                    ListaManuaisAtivos = New List(Of Manual)
                End If
                If ListaManuaisInativos Is Nothing Then
                    ListaManuaisInativos = New List(Of Manual)
                End If

            End Sub


            ''' <summary>
            ''' Puts rows of the given AnoLetivo first, then keeps the first row for each
            ''' seven-field key, so a duplicate from that year wins. Example: with AnoLetivo = 7,
            ''' two rows equal in every key field but with years 6 and 7 yield only the year 7 row.
            ''' It appends to ListaManuaisAgrupada without clearing it first.
            ''' </summary>
            Public Sub AgrupaListaManuaisRespeitaAnoLetivo(AnoLetivo As Integer)
                Dim ManuaisCorAnoLetivo As New List(Of Manual)
                ManuaisCorAnoLetivo = ListaManuais.FindAll(Function(x) x.AnoLetivo = AnoLetivo)
                ManuaisCorAnoLetivo.AddRange(ListaManuais.FindAll(Function(x) x.AnoLetivo <> AnoLetivo))
                Dim Dc As New Dictionary(Of String, String)
                For Each M In ManuaisCorAnoLetivo
                    Dim Str = M.Fk_AnoEscolarRef & "#" & M.ISBN & "#" & M.Fk_AnoEscolar & "#" & M.IDEscola & "#" & M.Profissional & "#" & M.Recorrente & "#" & M.Preco
                    If Not Dc.ContainsKey(Str) Then
                        Dc.Add(Str, Str)
                        ListaManuaisAgrupada.Add(M)
                    End If
                Next
                Dc.Clear()
                Dc = Nothing
            End Sub

            ''' <summary>
            ''' Returns the distinct Fk_AnoEscolar values of the current view, plus LinhaPrincipal's
            ''' Fk_AnoEscolarRef if it is missing. Example: view years {5,6}, reference 7 gives
            ''' {5,6,7}.
            ''' </summary>
            Public Function GetListaIdsAnosInfo() As List(Of Integer)
                Dim AnoActual = LinhaPrincipal.Fk_AnoEscolarRef
                Dim resultado = ListaManuais.Select(Function(x) x.Fk_AnoEscolar).Distinct().ToList()
                If Not resultado.Contains(AnoActual) Then
                    resultado.Add(AnoActual)
                End If
                Return resultado
            End Function

            ''' <summary>
            ''' Same as GetListaIdsAnosInfo, but on DescAno text, with LinhaPrincipal's description
            ''' added last if it is absent.
            ''' </summary>
            Public Function GetListaNomeAnosInfo() As List(Of String)
                Dim AnoActual = LinhaPrincipal.DescAno
                Dim resultado = ListaManuais.Select(Function(x) x.DescAno).Distinct().ToList()
                If Not resultado.Contains(AnoActual) Then
                    resultado.Add(AnoActual)
                End If
                Return resultado

            End Function

            Public Function TemAnosDiferentes() As Boolean
                Return GetListaNomeAnosInfo.Count > 1
            End Function

            ''' <summary>
            ''' Joins with a bare comma and no space, in first-seen order.
            ''' </summary>
            Public Function ConvertInfoAnosParaInfoTooltip() As String
                Return String.Join(",", GetListaNomeAnosInfo())
            End Function

            Public Function GetTotalStock() As Integer
                ' Equivalent rows share one stock, so each is counted once (ListaManuaisAgrupada).
                Return ListaManuais.Intersect(ListaManuaisAgrupada).Sum(Function(x) x.Stock)
            End Function

            ''' <summary>
            ''' Sums over DefaultList, so it ignores both filtering and de-duplication.
            ''' </summary>
            Public Function GetTotalStockSemFiltragem() As Integer
                Return DefaultList.Sum(Function(x) x.Stock)
            End Function

            ''' <summary>
            ''' Sets each row's Stock from the map keyed by ID_ManualEscolarAnoLetivo, with 0 passed
            ''' as the fallback for ids that are absent. A Nothing map leaves stock unchanged.
            ''' </summary>
            Public Sub CalculaStock(ByVal DcIdsTotaisStock As Dictionary(Of Integer, Integer))
                If DcIdsTotaisStock Is Nothing Then
                    Exit Sub
                End If
                For Each Manual In ListaManuais
                    Manual.Stock = Dictionaries.Try(Of Integer, Integer)(DcIdsTotaisStock, Manual.ID_ManualEscolarAnoLetivo, 0)
                Next
            End Sub

            ''' <summary>
            ''' Compares against DefaultList, not the current view; an empty DefaultList gives 0 =
            ''' 0, so it returns True.
            ''' </summary>
            Public Function TodosInativos() As Boolean
                Dim InativosCount As Integer = (From c In DefaultList Where c.Ativo = False Select c).Count
                Return InativosCount = DefaultList.Count
            End Function
            ''' <summary>
            ''' Also stores the result in ListaManuaisInativos; Ativos does the same for active
            ''' rows.
            ''' </summary>
            Public Function Inativos() As List(Of Manual)
                ListaManuaisInativos = DefaultList.FindAll(Function(x) x.Ativo = False)
                Return ListaManuaisInativos
            End Function

            Public Function Ativos() As List(Of Manual)
                ListaManuaisAtivos = DefaultList.FindAll(Function(x) x.Ativo = True)
                Return ListaManuaisAtivos
            End Function

            Public Function GetDefaultList() As List(Of Manual)
                Return DefaultList
            End Function

            Public Function FiltrarEscolas(IdEscola As Integer) As List(Of Manual)
                Return DefaultList.FindAll(Function(x) x.IDEscola = IdEscola)
            End Function

            Public Function ExcluirIds(LidsManualAnoLetivo As List(Of Integer)) As List(Of Manual)
                Return DefaultList.FindAll(Function(x) Not LidsManualAnoLetivo.Contains(x.ID_ManualEscolarAnoLetivo))
            End Function

            Public Function FiltrarAnoEscolar(FkAno As Integer) As List(Of Manual)
                Return DefaultList.FindAll(Function(x) x.Fk_AnoEscolar = FkAno)
            End Function

        End Class

        ''' <summary>
        ''' Sorting newest AnoLetivo first sets the order within each year group used by the
        ''' grouping passes below.
        ''' </summary>
        Public Sub New(Manuais As List(Of Manual))
            Me.Manuais = Manuais
            Me.Manuais = Me.Manuais.OrderByDescending(Function(x) x.AnoLetivo).ToList()

            ListaAgrupada = New List(Of InfoGrupo)
        End Sub

        ''' <summary>
        ''' Walks rows of the given year first, so each group's LinhaPrincipal comes from that year
        ''' when one exists. It then builds one group per ISBN#Fk_AnoEscolarRef key from all
        ''' matching rows. Groups are appended and ListaAgrupada is not cleared, so a second call
        ''' adds another set.
        ''' </summary>
        Public Sub AgrupaManuaisISBN_Ano(AnoLetivo As Integer)
            Dim Dc As New Dictionary(Of String, String)

            Dim ManuaisCorAnoLetivo As New List(Of Manual)
            ManuaisCorAnoLetivo = Manuais.FindAll(Function(x) x.AnoLetivo = AnoLetivo)
            ManuaisCorAnoLetivo.AddRange(Manuais.FindAll(Function(x) x.AnoLetivo <> AnoLetivo))

            For Each M In ManuaisCorAnoLetivo
                Dim str = M.ISBN & "#" & M.Fk_AnoEscolarRef
                If Not Dc.ContainsKey(str) Then
                    Dc.Add(str, str)
                    Dim Lista = Manuais.FindAll(Function(x) x.ISBN = M.ISBN And x.Fk_AnoEscolarRef = M.Fk_AnoEscolarRef)
                    Dim Grupo = New InfoGrupo(M, Lista)
                    Grupo.AgrupaListaManuaisRespeitaAnoLetivo(AnoLetivo)
                    ListaAgrupada.Add(Grupo)
                End If
            Next
            Dc.Clear()
            Dc = Nothing
        End Sub

        ''' <summary>
        ''' Matching is case-insensitive substring on the main row's title and subject; Titulo and
        ''' Disciplina must not be Nothing. With Ativos True, the full list is restored and a group
        ''' is kept if any row is active. Otherwise the view is narrowed to inactive rows and a
        ''' group is kept only if all its rows are inactive and it has at least one.
        ''' </summary>
        Public Function Filtrar(Titulo As String, Disciplina As String, Ativos As Boolean) As List(Of InfoGrupo)
            Titulo = Titulo.ToUpper()
            Disciplina = Disciplina.ToUpper()
            Dim Lista As New List(Of InfoGrupo)
            For Each Grupo In ListaAgrupada
                If (Grupo.LinhaPrincipal.Titulo.ToUpper().Contains(Titulo) Or Titulo = "") And
                   (Grupo.LinhaPrincipal.Disciplina.ToUpper().Contains(Disciplina) Or Disciplina = "") Then
                    If Ativos Then
                        Grupo.ListaManuais = Grupo.GetDefaultList()
                        If Not Grupo.TodosInativos Then
                            Lista.Add(Grupo)
                        End If
                    Else
                        Grupo.ListaManuais = Grupo.Inativos()
                        If Grupo.TodosInativos() And Grupo.ListaManuais.Count > 0 Then
                            Lista.Add(Grupo)
                        End If
                    End If
                End If
            Next
            Return Lista
        End Function

        ''' <summary>
        ''' Subject must match exactly, ignoring case; "&lt;DISCIPLINA&gt;" or an empty string
        ''' matches any subject, Ano = 0 matches any year and Escola = -1 skips the school filter.
        ''' </summary>
        Public Function Filtrar(Disc As String, Ano As Integer, Escola As Integer, Titulo As String) As List(Of InfoGrupo)
            Dim Lista As New List(Of InfoGrupo)
            Disc = Disc.ToUpper()
            Titulo = Titulo.ToUpper()
            For Each Grupo In ListaAgrupada
                ' Backfills a zero reference year from Fk_AnoEscolar on the shared main row, so
                ' the change persists after this call.
                If Grupo.LinhaPrincipal.Fk_AnoEscolarRef = 0 Then
                    Grupo.LinhaPrincipal.Fk_AnoEscolarRef = Grupo.LinhaPrincipal.Fk_AnoEscolar
                End If
                If (Grupo.LinhaPrincipal.Disciplina.ToUpper() = Disc Or Disc = "<DISCIPLINA>" Or Disc = "") And
                    (Grupo.LinhaPrincipal.Fk_AnoEscolarRef = Ano Or Ano = 0) And
                        (Grupo.LinhaPrincipal.Titulo.ToUpper().Contains(Titulo) Or Titulo = "") Then
                    If Escola <> -1 Then
                        Grupo.ListaManuais = Grupo.FiltrarEscolas(Escola)
                        If Grupo.ListaManuais.Count > 0 Then
                            Lista.Add(Grupo)
                        End If
                    Else
                        Grupo.ListaManuais = Grupo.GetDefaultList()
                        If Grupo.ListaManuais.Count > 0 Then
                            Lista.Add(Grupo)
                        End If
                    End If
                End If
            Next

            Return Lista
        End Function


        ''' <summary>
        ''' Drops rows whose ID_ManualEscolarAnoLetivo is listed, and groups left empty; the id list
        ''' must not be Nothing.
        ''' </summary>
        Public Function ExcluirIds(LidsManualAnoLetivo As List(Of Integer)) As List(Of InfoGrupo)
            Dim Lista As New List(Of InfoGrupo)
            For Each Grupo In ListaAgrupada
                Grupo.ListaManuais = Grupo.ExcluirIds(LidsManualAnoLetivo)
                If Grupo.ListaManuais.Count > 0 Then
                    Lista.Add(Grupo)
                End If

            Next
            Return Lista
        End Function

        ''' <summary>
        ''' Narrows each view to rows with the given Fk_AnoEscolar, counted from DefaultList, and
        ''' keeps non-empty groups.
        ''' </summary>
        Public Function FiltarAnoEscolar(FkAno As Integer) As List(Of InfoGrupo)
            Dim Lista As New List(Of InfoGrupo)
            For Each Grupo In ListaAgrupada
                Grupo.ListaManuais = Grupo.FiltrarAnoEscolar(FkAno)
                If Grupo.ListaManuais.Count > 0 Then
                    Lista.Add(Grupo)
                End If
            Next
            Return Lista
        End Function

        Public Property ListaAgrupada As List(Of InfoGrupo)

        ''' <summary>
        ''' Same lookup as InfoGrupo.CalculaStock, applied to every row passed to the constructor.
        ''' </summary>
        Public Sub CalculaStock(ByVal DcIdsTotaisStock As Dictionary(Of Integer, Integer))
            If DcIdsTotaisStock Is Nothing Then
                Exit Sub
            End If
            For Each Manual In Manuais
                Manual.Stock = Dictionaries.Try(Of Integer, Integer)(DcIdsTotaisStock, Manual.ID_ManualEscolarAnoLetivo, 0)
            Next
        End Sub
    End Class
End Namespace
