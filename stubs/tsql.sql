-- Stand-in part for SQL Server: the T-SQL functions that the given SQL uses, defined for
-- PostgreSQL. isnull(x, y), format(date, 'MM') and + joining text.
create or replace function isnull(anycompatible, anycompatible) returns anycompatible
  language sql immutable as 'select coalesce($1, $2)';
create or replace function format(date, text) returns text
  language sql immutable as 'select to_char($1, $2)';
set client_min_messages = warning;
drop operator if exists + (text, text);
create operator + (leftarg = text, rightarg = text, function = textcat);
