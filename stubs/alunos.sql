-- Linhas de referência no lugar das tabelas de alunos, candidaturas e turmas do resto do programa
-- escolar: ident.IdentAluno (alunos), sase.Candidatura (candidaturas à ação social escolar, a que os
-- manuais se emprestam), ensinobasico.Turma (turmas do ensino básico) e cydania.Turma (turmas dos
-- cursos profissionais). Pode correr-se várias vezes: linhas já existentes ficam como estão.
SET client_min_messages = warning;

INSERT INTO ident.IdentAluno (Pk_IdentAluno, Nome, NumeroProcesso) VALUES
  (1, 'Ana Martins', 1001),
  (2, 'Bruno Silva', 1002),
  (3, 'Carla Sousa', 1003),
  (4, 'Diogo Pereira', 1004)
ON CONFLICT DO NOTHING;

INSERT INTO ensinobasico.Turma (Pk_Turma, Fk_Escola) VALUES
  (1, 101),
  (2, 101),
  (3, 103)
ON CONFLICT DO NOTHING;

INSERT INTO cydania.Turma (Pk_Turma, Fk_EscolaAgrupamento) VALUES
  (1, 3),
  (2, 3)
ON CONFLICT DO NOTHING;

-- Fk_Turma aponta para ensinobasico.Turma, ou para cydania.Turma quando MatriculaCydaNia.
INSERT INTO sase.Candidatura (Pk_Candidatura, Fk_Aluno, Fk_Turma, Fk_Ano, AnoLectivo, Fk_Escalao, NomeTurma,
                              Repetente, Fk_Matricula, Fk_Escola, MatriculaLandaRia, MatriculaCydaNia, SemLivros,
                              EmprestimoLivros) VALUES
  (1, 1, 1, 6,  2024, 1, '5.º A',  false, 1, 101, true,  false, false, false),
  (2, 2, 2, 8,  2024, 2, '7.º B',  false, 2, 101, true,  false, false, false),
  (3, 3, 1, 14, 2024, 1, '10.º P', false, 3, 103, false, true,  false, false),
  (4, 4, 3, 2,  2023, 2, '1.º A',  false, 4, 103, true,  false, false, false)
ON CONFLICT DO NOTHING;

-- As sequências continuam depois dos ids fixos.
DO $$
BEGIN
  PERFORM setval(pg_get_serial_sequence('ident.identaluno', 'pk_identaluno'), (SELECT max(Pk_IdentAluno) FROM ident.IdentAluno));
  PERFORM setval(pg_get_serial_sequence('ensinobasico.turma', 'pk_turma'), (SELECT max(Pk_Turma) FROM ensinobasico.Turma));
  PERFORM setval(pg_get_serial_sequence('cydania.turma', 'pk_turma'), (SELECT max(Pk_Turma) FROM cydania.Turma));
  PERFORM setval(pg_get_serial_sequence('sase.candidatura', 'pk_candidatura'), (SELECT max(Pk_Candidatura) FROM sase.Candidatura));
END
$$;
