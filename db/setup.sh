#!/usr/bin/env bash
# Prepara a base de dados local (PostgreSQL no lugar do SQL Server): arranca o cluster se estiver
# parado, cria o utilizador e a base quando faltam, carrega db/schema.sql e as linhas de referência
# de stubs/*.sql. Pode correr-se várias vezes: nada do que já existe é apagado.
# Uso: bash db/setup.sh [base]   (por omissão a base manuais do App.config; os testes usam manuais_testes)
set -euo pipefail
cd "$(dirname "$0")/.."
base=${1:-manuais}
cluster=$(pg_lsclusters -h | head -n 1)
[ -n "$cluster" ] || { pg_createcluster 15 main >/dev/null; cluster=$(pg_lsclusters -h | head -n 1); }
set -- $cluster
[ "$4" = online ] || pg_ctlcluster "$1" "$2" start
psql_pg() { runuser -u postgres -- psql -v ON_ERROR_STOP=1 -qtA "$@"; }
[ "$(psql_pg -c "SELECT 1 FROM pg_roles WHERE rolname='manuais'")" = 1 ] || psql_pg -c "CREATE ROLE manuais LOGIN PASSWORD 'manuais'"
[ "$(psql_pg -c "SELECT 1 FROM pg_database WHERE datname='$base'")" = 1 ] || psql_pg -c "CREATE DATABASE $base OWNER manuais"
export PGPASSWORD=manuais
for f in db/schema.sql stubs/*.sql; do
  [ -f "$f" ] && psql -h localhost -U manuais -d "$base" -v ON_ERROR_STOP=1 -q -f "$f"
done
echo "base de dados $base pronta"
