-- Linhas de referência no lugar das tabelas de escolas do agrupamento do resto do programa escolar
-- (ident.EscolasAgrupamento e os seus níveis de ensino, ident.EscolasAgrupamentoNivelEnsino):
-- escolas ativas (Activa = 1) e uma inativa (Activa = 0), que Services/Escolas.vb separa.
-- Pode correr-se várias vezes: linhas já existentes ficam como estão.
SET client_min_messages = warning;

INSERT INTO ident.EscolasAgrupamento (Pk_EscolaAgrupamento, Fk_Escola, NomeEscola, Activa) VALUES
  (1, 101, 'Escola Básica da Vila', 1),
  (2, 101, 'Escola Básica e Secundária do Monte', 1),
  (3, 103, 'Escola Secundária do Porto Novo', 1),
  (4, 104, 'Escola Básica do Outeiro (encerrada)', 0)
ON CONFLICT DO NOTHING;

INSERT INTO ident.EscolasAgrupamentoNivelEnsino (Pk_EscolasAgrupamentoNivelEnsino, Fk_EscolaAgrupamento, Fk_NivelEnsino) VALUES
  (1, 1, 1),
  (2, 1, 2),
  (3, 2, 3),
  (4, 2, 4),
  (5, 3, 5),
  (6, 3, 8),
  (7, 4, 2)
ON CONFLICT DO NOTHING;

-- As sequências continuam depois dos ids fixos.
DO $$
BEGIN
  PERFORM setval(pg_get_serial_sequence('ident.escolasagrupamento', 'pk_escolaagrupamento'), (SELECT max(Pk_EscolaAgrupamento) FROM ident.EscolasAgrupamento));
  PERFORM setval(pg_get_serial_sequence('ident.escolasagrupamentonivelensino', 'pk_escolasagrupamentonivelensino'), (SELECT max(Pk_EscolasAgrupamentoNivelEnsino) FROM ident.EscolasAgrupamentoNivelEnsino));
END
$$;
