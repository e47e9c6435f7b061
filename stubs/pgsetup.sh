# Stand-in database server (PostgreSQL in place of the customer's SQL Server): starts Debian's
# PostgreSQL cluster when none is online and makes the login role that the component uses.
# Sourced by stubs/start.sh and tests/run.sh.
if ! pg_lsclusters -h 2>/dev/null | grep -q online; then
  rm -f /var/run/postgresql/.s.PGSQL.*.lock  # left by a killed server; none runs now
  pg_ctlcluster $(pg_lsclusters -h | awk 'NR == 1 {print $1, $2}') start
fi
su postgres -c "psql -tAc \"select 1 from pg_roles where rolname='oeq'\"" | grep -q 1 ||
  su postgres -c "psql -qc \"create role oeq login createdb password 'oeq'\""
# A display answers when its socket takes a connection; a socket left by a killed Xvfb does not.
x_up() { python3 -c "import socket; socket.socket(socket.AF_UNIX).connect('/tmp/.X11-unix/X${1#:}')" 2>/dev/null; }
if [ -z "${DISPLAY:-}" ] || ! x_up "${DISPLAY%.*}"; then
  if ! x_up :99; then
    # Started with USR1 ignored, Xvfb sends USR1 to its parent once it takes connections; the
    # handler stays, and -noreset keeps the server from resetting (and signalling) as clients leave.
    rm -f /tmp/.X11-unix/X99 /tmp/.X99-lock
    trap : USR1; (trap '' USR1; exec Xvfb :99 -screen 0 1920x1080x24 -noreset >/dev/null 2>&1) & wait $! || :
  fi
  export DISPLAY=:99
fi
export MONO_IOMAP=all
