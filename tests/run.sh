# Test command: starts the stand-in database and a display when needed, then runs the tests.
set -e
cd "$(dirname "$0")/.."
. stubs/pgsetup.sh
su postgres -c "psql -tAc \"select 1 from pg_database where datname='oeq_test'\"" | grep -q 1 ||
  su postgres -c "createdb -O oeq oeq_test"
timeout 1200 dotnet test tests/OEOutsQuote.Tests.vbproj "$@"
