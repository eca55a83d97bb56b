-- The sample database: a role with a password (SQL login), a role for the operating-system user
-- given as osuser (trusted login over the socket), and a small table.
DROP DATABASE IF EXISTS quicdemo;
DROP ROLE IF EXISTS quic;
CREATE ROLE quic LOGIN PASSWORD 'quic-secret';
SELECT format('CREATE ROLE %I LOGIN', :'osuser')
    WHERE NOT EXISTS (SELECT FROM pg_roles WHERE rolname = :'osuser') \gexec
CREATE DATABASE quicdemo;
\c quicdemo
CREATE TABLE patients (name text, city text);
INSERT INTO patients VALUES ('Ada Lovelace', 'London'), ('Alan Turing', 'Manchester');
GRANT SELECT ON patients TO quic, :"osuser";
