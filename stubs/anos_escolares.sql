-- Linhas de referência no lugar da tabela de anos escolares do resto do programa escolar
-- (ident.NomeAnoEscolar). Os ids são fixos porque Services/AnosEscolares.vb os filtra por valor:
-- DaListaAnosEscolares guarda 17 e 24-38 (False) ou 18-23 e 42-45 (True); DaDicionarioAnosEscolares
-- guarda 1-16, 18-23, 42-45 e 47-62. Níveis de ensino até 5 mostram a Designacao, os outros o
-- NomeAbreviadoParaTurma. Pode correr-se várias vezes: linhas já existentes ficam como estão.
SET client_min_messages = warning;

INSERT INTO ident.NomeAnoEscolar (Pk_NomeAnoEscolar, Designacao, NomeAbreviadoParaTurma, Fk_NivelEnsino) VALUES
  (1,  'Pré-escolar', 'PE', 1),
  (2,  '1.º ano', '1.º', 2),
  (3,  '2.º ano', '2.º', 2),
  (4,  '3.º ano', '3.º', 2),
  (5,  '4.º ano', '4.º', 2),
  (6,  '5.º ano', '5.º', 3),
  (7,  '6.º ano', '6.º', 3),
  (8,  '7.º ano', '7.º', 4),
  (9,  '8.º ano', '8.º', 4),
  (10, '9.º ano', '9.º', 4),
  (11, 'Percurso alternativo do 2.º ciclo', 'PA2', 3),
  (12, 'Percurso alternativo do 3.º ciclo', 'PA3', 4),
  (13, 'Curso de educação e formação', 'CEF', 4),
  (14, '10.º ano', '10.º', 5),
  (15, '11.º ano', '11.º', 5),
  (16, '12.º ano', '12.º', 5),
  (17, 'Educação e formação de adultos', 'EFA', 6),
  (18, 'Programa regional, nível 1', 'PR1', 7),
  (19, 'Programa regional, nível 2', 'PR2', 7),
  (20, 'Programa regional, nível 3', 'PR3', 7),
  (21, 'Programa regional, nível 4', 'PR4', 7),
  (22, 'Programa regional, nível 5', 'PR5', 7),
  (23, 'Programa regional, nível 6', 'PR6', 7),
  (24, 'Curso profissional, módulo 1', 'CP1', 8),
  (25, 'Curso profissional, módulo 2', 'CP2', 8),
  (26, 'Curso profissional, módulo 3', 'CP3', 8),
  (27, 'Curso profissional, módulo 4', 'CP4', 8),
  (28, 'Curso profissional, módulo 5', 'CP5', 8),
  (29, 'Curso profissional, módulo 6', 'CP6', 8),
  (30, 'Curso profissional, módulo 7', 'CP7', 8),
  (31, 'Curso profissional, módulo 8', 'CP8', 8),
  (32, 'Curso profissional, módulo 9', 'CP9', 8),
  (33, 'Curso profissional, módulo 10', 'CP10', 8),
  (34, 'Curso profissional, módulo 11', 'CP11', 8),
  (35, 'Curso profissional, módulo 12', 'CP12', 8),
  (36, 'Curso profissional, módulo 13', 'CP13', 8),
  (37, 'Curso profissional, módulo 14', 'CP14', 8),
  (38, 'Curso profissional, módulo 15', 'CP15', 8),
  (42, 'Programa regional, nível 7', 'PR7', 7),
  (43, 'Programa regional, nível 8', 'PR8', 7),
  (44, 'Programa regional, nível 9', 'PR9', 7),
  (45, 'Programa regional, nível 10', 'PR10', 7),
  (47, 'Formação modular 1', 'FM1', 9),
  (48, 'Formação modular 2', 'FM2', 9),
  (49, 'Formação modular 3', 'FM3', 9),
  (50, 'Formação modular 4', 'FM4', 9),
  (51, 'Formação modular 5', 'FM5', 9),
  (52, 'Formação modular 6', 'FM6', 9),
  (53, 'Formação modular 7', 'FM7', 9),
  (54, 'Formação modular 8', 'FM8', 9),
  (55, 'Formação modular 9', 'FM9', 9),
  (56, 'Formação modular 10', 'FM10', 9),
  (57, 'Formação modular 11', 'FM11', 9),
  (58, 'Formação modular 12', 'FM12', 9),
  (59, 'Formação modular 13', 'FM13', 9),
  (60, 'Formação modular 14', 'FM14', 9),
  (61, 'Formação modular 15', 'FM15', 9),
  (62, 'Formação modular 16', 'FM16', 9)
ON CONFLICT DO NOTHING;

-- As sequências continuam depois dos ids fixos.
DO $$
BEGIN
  PERFORM setval(pg_get_serial_sequence('ident.nomeanoescolar', 'pk_nomeanoescolar'), (SELECT max(Pk_NomeAnoEscolar) FROM ident.NomeAnoEscolar));
END
$$;
