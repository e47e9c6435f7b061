# Start command: builds the component, the host stand-in and the SQT entry stand-in into out/,
# creates and loads the demo database when it is missing, and opens the Outstanding Quotations
# window through the host stand-in for the given user and branch.
# Use: bash stubs/start.sh [user] [branch]     (default: admin 1)
set -e
cd "$(dirname "$0")/.."
. stubs/pgsetup.sh
dotnet build src -o out/components -v q -nologo
dotnet build stubs/sqtentry -o out/components -v q -nologo
dotnet build stubs/host -o out -v q -nologo
mkdir -p out/parameters
if ! su postgres -c "psql -tAc \"select 1 from pg_database where datname='oeq_demo'\"" | grep -q 1; then
  su postgres -c "createdb -O oeq oeq_demo"
  cat src/schema.sql stubs/tsql.sql stubs/demo.sql | PGPASSWORD=oeq psql -q -h localhost -U oeq oeq_demo
fi
exec mono out/Host.exe "${1:-admin}" "${2:-1}" "Host=localhost;Username=oeq;Password=oeq;Database=oeq_demo"
