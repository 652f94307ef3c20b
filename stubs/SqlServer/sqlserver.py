#!/usr/bin/env python3
"""Stand-in for Microsoft SQL Server (the X100 project database).

Speaks as much TDS 7.4 as Mono's managed System.Data.SqlClient uses: PRELOGIN with TLS inside the
pre-login packets (Encrypt=True), LOGIN7 with a SQL login, MARS (SMP framing, MultipleActiveResultSets=True),
SQL batches, RPC (sp_executesql with typed parameters, stored procedures by name), transactions,
result sets with browse-mode key information (SqlCommandBuilder), and errors with SQL Server's numbers
and messages (2627 duplicate key, 547 reference conflict, 1827 for a full database).
The T-SQL is run on sqlite3, translated only as far as the program's SQL needs: schema prefix X100,
sequences (NEXT VALUE FOR, sys.sequences), TOP n, [name] quoting, case-insensitive text.
The database is made from the T-SQL schema script that ships with the program (Schema.sql).

Start:  python3 stubs/SqlServer/sqlserver.py [--port N] [--db FILE] [--schema FILE] [--cert PEM] [--key PEM] [--admins sa]
  port:   --port, else the environment variable SOLRATO_SQL_PORT, else 14330 (the port of bin/connections.config);
          listens on 127.0.0.1 only.
  db:     the sqlite file holding the data, made from the schema script when absent (bin/AppData/X100.sqlite).
  schema: the T-SQL schema script (bin/Schema.sql, from src/Solrato.X100.DatabaseInterface/Database/Schema.sql).
  cert:   PEM certificate and key (or --key) for 127.0.0.1 that Mono trusts (bin/sqlserver.pem, made by build.sh).
  admins: comma-separated SQL logins in the sysadmin role (IS_SRVROLEMEMBER, [dbo].[Is_SID_Administrator]);
          else the environment variable SOLRATO_SQL_ADMINS, else sa.
run.sh starts it in the background for the X100 programs; it runs until killed.
Any SQL login and password is accepted. Ready when it prints "listening on 127.0.0.1:PORT".
"""
import argparse
import datetime
import os
import re
import socket
import sqlite3
import ssl
import struct
import sys
import threading

HERE = os.path.dirname(os.path.abspath(__file__))
BIN = os.path.join(HERE, '..', '..', 'bin')
VERBOSE = False


def log(*a):
    if VERBOSE:
        print(*a, file=sys.stderr, flush=True)


class SqlError(Exception):
    def __init__(self, number, message, klass=16, state=1):
        super().__init__(message)
        self.number, self.message, self.klass, self.state = number, message, klass, state


# ----------------------------------------------------------------------------------------------
# Dates are kept as text 'YYYY-MM-DD HH:MM:SS.fffffff' (sorts and compares as the values do).
EPOCH0001 = datetime.date(1, 1, 1).toordinal()
EPOCH1900 = datetime.date(1900, 1, 1).toordinal()


def date_text(ordinal, ticks):
    d = datetime.date.fromordinal(ordinal)
    s, frac = divmod(ticks, 10_000_000)
    return '%04d-%02d-%02d %02d:%02d:%02d.%07d' % (d.year, d.month, d.day, s // 3600, s // 60 % 60, s % 60, frac)


def parse_date_text(t):
    m = re.match(r'(\d{4})-(\d\d)-(\d\d)(?:[ T](\d\d):(\d\d)(?::(\d\d)(?:\.(\d+))?)?)?', str(t))
    if not m:
        raise SqlError(241, 'Conversion failed when converting date and/or time from character string.')
    y, mo, d, h, mi, s, f = m.groups()
    ticks = ((int(h or 0) * 60 + int(mi or 0)) * 60 + int(s or 0)) * 10_000_000 + int(((f or '') + '0000000')[:7])
    return datetime.date(int(y), int(mo), int(d)).toordinal(), ticks


def sysdatetime():
    n = datetime.datetime.now()
    return date_text(n.toordinal(), ((n.hour * 60 + n.minute) * 60 + n.second) * 10_000_000 + n.microsecond * 10)


# ----------------------------------------------------------------------------------------------
# Column types: the declared type of the schema decides the TDS type of a result column.
COLLATION = bytes([0x09, 0x04, 0xD0, 0x00, 0x34])  # SQL_Latin1_General_CP1_CI_AS


class SqlType:
    def __init__(self, decl):
        t = decl.upper().replace(' ', '')
        m = re.match(r'([A-Z0-9]+)(?:\((MAX|\d+)(?:,\d+)?\))?', t)
        self.name, size = m.group(1), m.group(2)
        self.max = size == 'MAX'
        self.size = int(size) if size and size != 'MAX' else None
        if self.name in ('NVARCHAR', 'NCHAR', 'VARCHAR', 'CHAR', 'SYSNAME') and self.size is None and not self.max:
            self.size = 128 if self.name == 'SYSNAME' else 1
        self.is_long = self.max or self.name in ('XML', 'NTEXT', 'TEXT', 'IMAGE')
        self.nullable = True

    FIXED = {'BIGINT': 0x7F, 'INT': 0x38, 'INTEGER': 0x38, 'SMALLINT': 0x34, 'TINYINT': 0x30, 'BIT': 0x32, 'FLOAT': 0x3E,
             'REAL': 0x3E, 'DATETIME': 0x3D}

    def typeinfo(self, nullable=True):
        n = self.name
        if not nullable and n in self.FIXED:     # SQL Server's own form for NOT NULL columns
            return bytes([self.FIXED[n]])
        if n == 'BIGINT': return bytes([0x26, 8])
        if n in ('INT', 'INTEGER'): return bytes([0x26, 4])
        if n == 'SMALLINT': return bytes([0x26, 2])
        if n == 'TINYINT': return bytes([0x26, 1])
        if n == 'BIT': return bytes([0x68, 1])
        if n in ('FLOAT', 'REAL', 'DECIMAL', 'NUMERIC'): return bytes([0x6D, 8])
        if n == 'DATETIME': return bytes([0x6F, 8])
        if n == 'DATETIME2': return bytes([0x2A, 7])
        if n == 'UNIQUEIDENTIFIER': return bytes([0x24, 16])
        if n == 'XML': return bytes([0xF1, 0])
        if n in ('VARBINARY', 'BINARY', 'IMAGE'):
            return bytes([0xA5]) + struct.pack('<H', 0xFFFF if self.max or n == 'IMAGE' else self.size)
        if n in ('VARCHAR', 'CHAR', 'TEXT'):
            return bytes([0xA7]) + struct.pack('<H', 0xFFFF if self.max or n == 'TEXT' else self.size) + COLLATION
        return bytes([0xE7]) + struct.pack('<H', 0xFFFF if self.max or n == 'NTEXT' else 2 * self.size) + COLLATION

    def plp(self):
        return self.is_long

    def value(self, v, nullable=True):
        n = self.name
        if not nullable and n in self.FIXED:
            return self.value(v)[1:]
        if n in ('BIGINT', 'INT', 'INTEGER', 'SMALLINT', 'TINYINT'):
            if v is None: return b'\x00'
            ln = {'BIGINT': 8, 'SMALLINT': 2, 'TINYINT': 1}.get(n, 4)
            return bytes([ln]) + int(v).to_bytes(ln, 'little', signed=n != 'TINYINT')
        if n == 'BIT':
            return b'\x00' if v is None else bytes([1, 1 if v else 0])
        if n in ('FLOAT', 'REAL', 'DECIMAL', 'NUMERIC'):
            return b'\x00' if v is None else b'\x08' + struct.pack('<d', float(v))
        if n in ('DATETIME', 'DATETIME2'):
            if v is None: return b'\x00'
            o, ticks = parse_date_text(v)
            if n == 'DATETIME':
                return b'\x08' + struct.pack('<iI', o - EPOCH1900, round(ticks * 3 / 100_000))
            return b'\x08' + ticks.to_bytes(5, 'little') + (o - EPOCH0001).to_bytes(3, 'little')
        if n == 'UNIQUEIDENTIFIER':
            if v is None: return b'\x00'
            import uuid
            return b'\x10' + uuid.UUID(str(v)).bytes_le
        if n in ('VARBINARY', 'BINARY', 'IMAGE'):
            data = None if v is None else (bytes(v) if not isinstance(v, str) else v.encode('utf-8'))
        elif n in ('VARCHAR', 'CHAR', 'TEXT'):
            data = None if v is None else str(v).encode('cp1252', 'replace')
        else:
            data = None if v is None else str(v).encode('utf-16-le')
        if self.plp():
            if data is None: return b'\xff' * 8
            out = struct.pack('<Q', len(data))
            if data: out += struct.pack('<I', len(data)) + data
            return out + b'\x00\x00\x00\x00'
        return b'\xff\xff' if data is None else struct.pack('<H', len(data)) + data


def bvarchar(s):
    b = (s or '').encode('utf-16-le')
    return bytes([len(b) // 2]) + b


def usvarchar(s):
    b = (s or '').encode('utf-16-le')
    return struct.pack('<H', len(b) // 2) + b


# ----------------------------------------------------------------------------------------------
# Database: schema script (T-SQL) translated to sqlite; column types, keys and constraint names kept.
class Catalog:
    def __init__(self):
        self.coltypes = {}      # column name -> SqlType (the widest declared under that name)
        self.tables = {}        # table -> [(column, SqlType)]
        self.keys = {}          # table -> [pk columns]
        self.uniques = {}       # table -> [(name, [columns])] incl. primary key
        self.fks = {}           # child table -> [(name, [columns], parent table)]


def strip_comments(sql):
    return re.sub(r'--[^\n]*', '', sql)


def split_top(text, sep=','):
    parts, depth, cur = [], 0, ''
    for ch in text:
        if ch == '(':
            depth += 1
        elif ch == ')':
            depth -= 1
        if ch == sep and depth == 0:
            parts.append(cur)
            cur = ''
        else:
            cur += ch
    parts.append(cur)
    return [p.strip() for p in parts if p.strip()]


def ident(s):
    return s.strip().strip('[]"').split('].[')[-1].split('.')[-1].strip('[]"').upper()


def cols(s):
    return [ident(c) for c in s.split(',')]


def create_database(path, schema_file):
    """Runs the T-SQL schema script: CREATE SCHEMA / SEQUENCE / TABLE / PROCEDURE, separated by GO."""
    con = sqlite3.connect(path)
    con.execute('CREATE TABLE IF NOT EXISTS sys_sequences (name TEXT PRIMARY KEY COLLATE NOCASE, '
                'current_value BIGINT, start_value BIGINT, increment BIGINT, started INT DEFAULT 0)')
    con.execute('CREATE TABLE IF NOT EXISTS sys_procedures (name TEXT PRIMARY KEY COLLATE NOCASE, body TEXT)')
    con.execute('CREATE TABLE IF NOT EXISTS sys_tsql_tables (name TEXT PRIMARY KEY, definition TEXT)')
    script = strip_comments(open(schema_file, encoding='utf-8-sig').read())
    for block in re.split(r'^\s*GO\s*$', script, flags=re.M | re.I):
        block = block.strip().rstrip(';').strip()
        if not block:
            continue
        m = re.match(r'CREATE\s+SCHEMA\b', block, re.I)
        if m:
            continue
        m = re.match(r'CREATE\s+SEQUENCE\s+([\w\[\].]+)(.*)', block, re.I | re.S)
        if m:
            start = re.search(r'START\s+WITH\s+(-?\d+)', m.group(2), re.I)
            inc = re.search(r'INCREMENT\s+BY\s+(-?\d+)', m.group(2), re.I)
            s = int(start.group(1)) if start else 1
            con.execute('INSERT INTO sys_sequences VALUES (?,?,?,?,0)',
                        (ident(m.group(1)), s, s, int(inc.group(1)) if inc else 1))
            continue
        m = re.match(r'CREATE\s+PROC(?:EDURE)?\s+([\w\[\].]+)\s+AS\s+(.*)', block, re.I | re.S)
        if m:
            con.execute('INSERT INTO sys_procedures VALUES (?,?)', (ident(m.group(1)), m.group(2).strip()))
            continue
        m = re.match(r'CREATE\s+TABLE\s+([\w\[\].]+)\s*\((.*)\)$', block, re.I | re.S)
        if m:
            con.execute('INSERT INTO sys_tsql_tables VALUES (?,?)', (ident(m.group(1)), block))
            con.execute(translate_create_table(ident(m.group(1)), m.group(2)))
            continue
        raise ValueError('schema script: cannot run ' + block[:60])
    con.commit()
    con.close()


def parse_table(body):
    """Columns, primary key, unique constraints and foreign keys of a T-SQL CREATE TABLE body."""
    columns, pk, uniques, fks = [], None, [], []
    for part in split_top(body):
        m = re.match(r'CONSTRAINT\s+(\w+)\s+(PRIMARY\s+KEY|UNIQUE)\s*(?:CLUSTERED|NONCLUSTERED)?\s*\((.*?)\)', part, re.I)
        if m:
            c = cols(m.group(3))
            uniques.append((m.group(1), c))
            if m.group(2).upper().startswith('PRIMARY'):
                pk = c
            continue
        m = re.match(r'CONSTRAINT\s+(\w+)\s+FOREIGN\s+KEY\s*\((.*?)\)\s*REFERENCES\s+([\w\[\].]+)\s*\((.*?)\)', part, re.I)
        if m:
            fks.append((m.group(1), cols(m.group(2)), ident(m.group(3)), cols(m.group(4))))
            continue
        m = re.match(r'(\[[^\]]+\]|\w+)\s+(\w+(?:\s*\(\s*(?:MAX|\d+)\s*(?:,\s*\d+)?\))?)(.*)', part, re.I | re.S)
        t = SqlType(m.group(2))
        t.nullable = not re.search(r'\bNOT\s+NULL\b', m.group(3), re.I)
        columns.append((ident(m.group(1)), t, m.group(3)))
    return columns, pk, uniques, fks


def translate_create_table(name, body):
    columns, pk, uniques, fks = parse_table(body)
    out = []
    for cname, t, rest in columns:
        rest = re.sub(r'SYSDATETIME\(\)', "sysdatetime()", rest, flags=re.I)
        coll = ' COLLATE NOCASE' if t.name in ('NVARCHAR', 'VARCHAR', 'NCHAR', 'CHAR', 'SYSNAME') else ''
        decl = {'XML': 'TEXT', 'DATETIME2': 'TEXT', 'DATETIME': 'TEXT', 'VARBINARY': 'BLOB', 'UNIQUEIDENTIFIER': 'TEXT'}.get(t.name, t.name)
        out.append('"%s" %s%s %s' % (cname, decl, coll, rest.strip()))
    for cname, c in uniques:
        out.append('CONSTRAINT %s %s (%s)' % (cname, 'PRIMARY KEY' if c == pk else 'UNIQUE', ','.join('"%s"' % x for x in c)))
    for cname, c, parent, pc in fks:
        out.append('CONSTRAINT %s FOREIGN KEY (%s) REFERENCES "%s" (%s)' % (
            cname, ','.join('"%s"' % x for x in c), parent, ','.join('"%s"' % x for x in pc)))
    return 'CREATE TABLE "%s" (%s)' % (name, ', '.join(out))


def load_catalog(con):
    cat = Catalog()
    for name, definition in con.execute('SELECT name, definition FROM sys_tsql_tables'):
        body = re.match(r'CREATE\s+TABLE\s+[\w\[\].]+\s*\((.*)\)$', definition, re.I | re.S).group(1)
        columns, pk, uniques, fks = parse_table(body)
        cat.tables[name] = [(c, t) for c, t, _ in columns]
        cat.keys[name] = pk or []
        cat.uniques[name] = uniques
        cat.fks[name] = [(n, c, p) for n, c, p, _ in fks]
        for c, t, _ in columns:
            old = cat.coltypes.get(c)
            if old is None or (t.max or (t.size or 0) > (old.size or 0)) and not old.max:
                cat.coltypes[c] = t
    return cat


# ----------------------------------------------------------------------------------------------
# T-SQL -> sqlite, only what the program sends.
def outside_strings(sql, fn):
    """Applies fn to the parts of sql outside string literals."""
    parts = re.split(r"('(?:[^']|'')*')", sql)
    return ''.join(p if i % 2 else fn(p) for i, p in enumerate(parts))


def add_limits(sql):
    """SELECT TOP n ... -> SELECT ... LIMIT n (at the end of that SELECT: its closing parenthesis or the end)."""
    while True:
        m = re.search(r'\bSELECT\s+TOP\s*\(?\s*(\d+)\s*\)?\s', sql, re.I)
        if not m:
            return sql
        depth, i = 0, m.end()
        while i < len(sql):
            ch = sql[i]
            if ch == "'":
                i = sql.index("'", i + 1)
            elif ch == '(':
                depth += 1
            elif ch == ')':
                if depth == 0:
                    break
                depth -= 1
            i += 1
        sql = sql[:m.start()] + 'SELECT ' + sql[m.end():i] + ' LIMIT ' + m.group(1) + sql[i:]


def translate(sql):
    def fix(p):
        p = re.sub(r'\[?\bX100\]?\.(?=[\[\w])', '', p, flags=re.I)
        p = re.sub(r'\[?\bdbo\]?\.(?=[\[\w])', '', p, flags=re.I)
        p = re.sub(r'\bsys\.sequences\b', 'sys_sequences', p, flags=re.I)
        p = re.sub(r'\bSYSDATETIME\(\)|\bGETDATE\(\)', 'sysdatetime()', p, flags=re.I)
        p = re.sub(r'\bISNULL\(', 'ifnull(', p, flags=re.I)
        p = re.sub(r'\bLEN\(', 'length(', p, flags=re.I)
        return p
    return add_limits(outside_strings(sql, fix))


SET_RE = re.compile(r'\bSET\s+(?:FMTONLY|NO_BROWSETABLE|NOCOUNT|XACT_ABORT|ANSI_\w+|QUOTED_IDENTIFIER|ARITHABORT|'
                    r'CONCAT_NULL_YIELDS_NULL|IMPLICIT_TRANSACTIONS|TEXTSIZE|LANGUAGE|DATEFORMAT|DEADLOCK_PRIORITY|'
                    r'LOCK_TIMEOUT|NUMERIC_ROUNDABORT|TRANSACTION\s+ISOLATION\s+LEVEL\s+(?:READ\s+\w+|REPEATABLE\s+READ|'
                    r'SERIALIZABLE|SNAPSHOT))\b(?:\s+(?:ON|OFF|-?\d+|\w+))?\s*;?', re.I)


def split_statements(sql):
    """Splits a batch at ';' and at the SET options SqlClient puts around a command. Returns
    a list of ('set', name, value) and ('sql', text)."""
    out = []
    for piece in split_outside(sql, ';'):
        pos = 0
        for m in SET_RE.finditer(piece):
            before = piece[pos:m.start()].strip()
            if before:
                out.append(('sql', before))
            words = m.group(0).rstrip(';').split()
            out.append(('set', words[1].upper(), words[-1].upper()))
            pos = m.end()
        rest = piece[pos:].strip()
        if rest:
            out.append(('sql', rest))
    return out


def split_outside(sql, sep):
    parts, cur, q = [], '', False
    for ch in sql:
        if ch == "'":
            q = not q
        if ch == sep and not q:
            parts.append(cur)
            cur = ''
        else:
            cur += ch
    parts.append(cur)
    return parts


def like_regex(pattern, escape=None):
    """A T-SQL LIKE pattern as a regular expression: % and _, [set], [^set] and [a-z] classes, an ESCAPE
    character; case-insensitive, as the default collation compares."""
    out, i = [], 0
    while i < len(pattern):
        ch = pattern[i]
        end = pattern.find(']', i + 2) if ch == '[' else -1
        if escape and ch == escape and i + 1 < len(pattern):
            i += 1
            out.append(re.escape(pattern[i]))
        elif ch == '%':
            out.append('.*')
        elif ch == '_':
            out.append('.')
        elif end > 0:
            body = pattern[i + 1:end]
            neg = body.startswith('^')
            body = re.sub(r'[\\\]\[^]', lambda m: '\\' + m.group(0), body[1:] if neg else body)
            out.append('[' + ('^' if neg else '') + body + ']')
            i = end
        else:
            out.append(re.escape(ch))
        i += 1
    return re.compile(''.join(out), re.I | re.S)


def tsql_like(pattern, value, escape=None):
    if pattern is None or value is None:
        return None
    return 1 if like_regex(str(pattern), escape).fullmatch(str(value)) else 0


def sqlite_error(e, sql):
    m = re.match(r'no such (table|column): (\S+)', str(e))
    if m and m.group(1) == 'table':
        return SqlError(208, "Invalid object name '%s'." % m.group(2))
    if m:
        return SqlError(207, "Invalid column name '%s'." % m.group(2).split('.')[-1])
    if 'locked' in str(e):
        return SqlError(1222, 'Lock request time out period exceeded.')
    return SqlError(102, '%s (%s)' % (e, sql[:200]), 15)


class NoCaseParams(dict):
    def __getitem__(self, k):
        return dict.__getitem__(self, k.upper())


# ----------------------------------------------------------------------------------------------
class Session:
    """State of one login: its sqlite connection, transaction, SET options."""

    def __init__(self, server, login):
        self.server = server
        self.login = login
        self.db = sqlite3.connect(server.dbpath, isolation_level=None, timeout=30, check_same_thread=False)
        self.db.execute('PRAGMA foreign_keys = ON')
        self.db.create_function('sysdatetime', 0, sysdatetime)
        self.db.create_function('is_srvrolemember', 1,
                                lambda role: 1 if role.lower() == 'sysadmin' and login.lower() in server.admins else 0)
        self.db.create_function('suser_sname', 0, lambda: login)
        self.db.create_function('lower', 1, lambda s: None if s is None else str(s).lower())
        self.db.create_function('upper', 1, lambda s: None if s is None else str(s).upper())
        self.db.create_function('like', 2, tsql_like)
        self.db.create_function('like', 3, tsql_like)
        self.in_tran = False
        self.fmtonly = False
        self.browse = False
        self.tran_id = 0

    # -- transactions
    def begin(self):
        if not self.in_tran:
            self.db.execute('BEGIN')
            self.in_tran = True
            self.server.tran_counter += 1
            self.tran_id = self.server.tran_counter

    def commit(self):
        if self.in_tran:
            self.db.execute('COMMIT')
            self.in_tran = False

    def rollback(self):
        if self.in_tran:
            self.db.execute('ROLLBACK')
            self.in_tran = False

    # -- statements
    def next_values(self, sql):
        def nv(m):
            name = ident(m.group(1))
            row = self.db.execute('SELECT current_value, increment, started FROM sys_sequences WHERE name=?', (name,)).fetchone()
            if row is None:
                raise SqlError(208, "Invalid object name '%s'." % m.group(1))
            value = row[0] + row[1] if row[2] else row[0]
            self.db.execute('UPDATE sys_sequences SET current_value=?, started=1 WHERE name=?', (value, name))
            return str(value)
        return re.sub(r'\bNEXT\s+VALUE\s+FOR\s+([\w\[\].]+)', nv, sql, flags=re.I)

    def execute(self, sql, params, out):
        """Runs one T-SQL statement; writes its tokens (result set or count) to out. Returns the DONE row count."""
        kind = sql.split(None, 1)[0].upper()
        if kind in ('BEGIN', 'COMMIT', 'ROLLBACK') and re.match(r'\w+\s+TRAN', sql, re.I):
            getattr(self, {'BEGIN': 'begin', 'COMMIT': 'commit', 'ROLLBACK': 'rollback'}[kind])()
            return kind, None
        if kind in ('SELECT', 'WITH') and not re.search(r'\bNEXT\s+VALUE\s+FOR\b', sql, re.I):
            return kind, self.select(sql, params, out)
        self.db.execute('SAVEPOINT stmt')
        try:
            self.db.execute('PRAGMA defer_foreign_keys = ON')
            text = translate(self.next_values(sql))
            log('exec', text, params)
            cur = self.db.execute(text, params)
            count = cur.rowcount
            bad = self.db.execute('PRAGMA foreign_key_check').fetchall()
            if bad:
                raise self.fk_error(kind, bad[0])
            if kind == 'SELECT':
                count = self.write_rows(cur, None, out)
        except sqlite3.IntegrityError as e:
            self.db.execute('ROLLBACK TO stmt')
            self.db.execute('RELEASE stmt')
            raise self.integrity_error(str(e))
        except sqlite3.OperationalError as e:
            self.db.execute('ROLLBACK TO stmt')
            self.db.execute('RELEASE stmt')
            if 'full' in str(e):
                raise SqlError(1827, 'CREATE DATABASE or ALTER DATABASE failed because the resulting cumulative '
                                     'database size would exceed your licensed limit of 10240 MB per database.', 17)
            raise sqlite_error(e, sql)
        except SqlError:
            self.db.execute('ROLLBACK TO stmt')
            self.db.execute('RELEASE stmt')
            raise
        self.db.execute('RELEASE stmt')
        return kind, count

    def fk_error(self, kind, row):
        table, _, parent, fkid = row
        defined = {}
        for name, c, p in self.server.catalog.fks.get(table.upper(), []):
            defined[(p, tuple(c))] = (name, c)
        fkcols = [r[3].upper() for r in self.db.execute('PRAGMA foreign_key_list("%s")' % table) if r[0] == fkid]
        name, c = defined.get((parent.upper(), tuple(fkcols)), ('FK_%s_%s' % (table, parent), fkcols))
        if kind == 'DELETE':
            return SqlError(547, 'The DELETE statement conflicted with the REFERENCE constraint "%s". The conflict '
                                 'occurred in database "X100", table "X100.%s", column \'%s\'.' % (name, table.upper(), c[0]))
        return SqlError(547, 'The %s statement conflicted with the FOREIGN KEY constraint "%s". The conflict occurred '
                             'in database "X100", table "X100.%s", column \'%s\'.' % (kind, name, parent.upper(), c[0]))

    def integrity_error(self, text):
        m = re.match(r'UNIQUE constraint failed: (.*)', text)
        if m:
            pairs = [x.strip().split('.') for x in m.group(1).split(',')]
            table = pairs[0][0].upper()
            c = [p[1].upper() for p in pairs]
            for name, ucols in self.server.catalog.uniques.get(table, []):
                if ucols == c:
                    what = 'PRIMARY KEY' if ucols == self.server.catalog.keys.get(table) else 'UNIQUE KEY'
                    return SqlError(2627, "Violation of %s constraint '%s'. Cannot insert duplicate key in object "
                                          "'X100.%s'." % (what, name, table), 14)
            return SqlError(2627, "Violation of UNIQUE KEY constraint. Cannot insert duplicate key in object 'X100.%s'." % table, 14)
        m = re.match(r'NOT NULL constraint failed: (\w+)\.(\w+)', text)
        if m:
            return SqlError(515, "Cannot insert the value NULL into column '%s', table 'X100.X100.%s'; column does not "
                                 "allow nulls. INSERT fails." % (m.group(2).upper(), m.group(1).upper()))
        return SqlError(547, text)

    def select(self, sql, params, out):
        text = translate(sql)
        if self.fmtonly:
            text = 'SELECT * FROM (%s) LIMIT 0' % text
        log('select', text, params)
        try:
            cur = self.db.execute(text, params)
        except sqlite3.Error as e:
            raise sqlite_error(e, sql)
        table = None
        if self.browse:
            m = re.match(r'\s*SELECT\s+.*?\s+FROM\s+([\w\[\].]+)\s*$', translate(sql), re.I | re.S)
            if m and ident(m.group(1)) in self.server.catalog.tables:
                table = ident(m.group(1))
        return self.write_rows(cur, table, out)

    def write_rows(self, cur, table, out):
        names = [d[0] for d in cur.description]
        rows = cur.fetchall()
        cat = self.server.catalog
        types = []
        for i, n in enumerate(names):
            key = n.strip('[]"').upper()
            if table is not None:
                t = dict(cat.tables[table]).get(key)
            else:
                t = cat.coltypes.get(key)
            if t is None:
                vals = [r[i] for r in rows if r[i] is not None]
                if vals and all(isinstance(v, int) for v in vals):
                    t = SqlType('INT' if all(-2 ** 31 <= v < 2 ** 31 for v in vals) else 'BIGINT')
                elif vals and all(isinstance(v, (int, float)) for v in vals):
                    t = SqlType('FLOAT')
                elif vals and all(isinstance(v, bytes) for v in vals):
                    t = SqlType('VARBINARY(MAX)')
                else:
                    t = SqlType('NVARCHAR(4000)')
            types.append(t)
        md = bytearray(b'\x81' + struct.pack('<H', len(names)))
        keys = cat.keys.get(table, []) if table else []
        for n, t in zip(names, types):
            nullable = t.nullable or table is None
            md += struct.pack('<IH', 0, 0x0008 | (0x0001 if nullable else 0)) + t.typeinfo(nullable)
            if t.name in ('NTEXT', 'TEXT', 'IMAGE'):
                md += b'\x00'
            label = n.strip('[]"')
            md += bvarchar(label if re.match(r'^\w+$', label) else '')
        out += md
        if table:
            tab = b'\x02' + usvarchar('X100') + usvarchar(table)
            out += b'\xa4' + struct.pack('<H', len(tab)) + tab
            ci = bytearray()
            for i, n in enumerate(names):
                ci += bytes([i + 1, 1, 0x08 if n.upper() in keys else 0])
            out += b'\xa5' + struct.pack('<H', len(ci)) + ci
        nullables = [t.nullable or table is None for t in types]
        for r in rows:
            out += b'\xd1'
            for v, t, nl in zip(r, types, nullables):
                out += t.value(v, nl)
        return len(rows)


# ----------------------------------------------------------------------------------------------
# RPC parameter values (TYPE_INFO then value) as sp_executesql gets them from SqlClient.
class Reader:
    def __init__(self, data):
        self.d, self.p = data, 0

    def take(self, n):
        b = self.d[self.p:self.p + n]
        self.p += n
        return b

    def u8(self): return self.take(1)[0]
    def u16(self): return struct.unpack('<H', self.take(2))[0]
    def u32(self): return struct.unpack('<I', self.take(4))[0]
    def u64(self): return struct.unpack('<Q', self.take(8))[0]
    def bvarchar(self): return self.take(2 * self.u8()).decode('utf-16-le')
    def usvarchar(self): return self.take(2 * self.u16()).decode('utf-16-le')
    def more(self): return self.p < len(self.d)

    def plp(self):
        total = self.u64()
        if total == 0xFFFFFFFFFFFFFFFF:
            return None
        data = bytearray()
        while True:
            n = self.u32()
            if n == 0:
                return bytes(data)
            data += self.take(n)

    def value(self):
        t = self.u8()
        if t in (0x26, 0x68, 0x6D, 0x6F, 0x24, 0x6A, 0x6C, 0x6E, 0x6F):   # INTN BITN FLTN DATETIMN GUID DECIMALN NUMERICN MONEYN
            maxlen = self.u8()
            prec = scale = 0
            if t in (0x6A, 0x6C):
                prec, scale = self.u8(), self.u8()
            n = self.u8()
            if n == 0:
                return None
            b = self.take(n)
            if t == 0x26: return int.from_bytes(b, 'little', signed=n > 1)
            if t == 0x68: return 1 if b[0] else 0
            if t == 0x6D: return struct.unpack('<d' if n == 8 else '<f', b)[0]
            if t == 0x6F:
                if n == 4:
                    days, mins = struct.unpack('<HH', b)
                    return date_text(EPOCH1900 + days, mins * 600_000_000)
                days, t300 = struct.unpack('<iI', b)
                return date_text(EPOCH1900 + days, round(t300 * 100_000 / 3))
            if t == 0x24:
                import uuid
                return str(uuid.UUID(bytes_le=bytes(b))).upper()
            if t in (0x6A, 0x6C):
                v = int.from_bytes(b[1:], 'little') / 10 ** scale
                return v if b[0] else -v
            return int.from_bytes(b, 'little', signed=True) / 10000
        if t in (0x30, 0x34, 0x38, 0x7F, 0x32, 0x3B, 0x3E, 0x3D, 0x3A, 0x3C, 0x7A):  # fixed-length types
            n = {0x30: 1, 0x34: 2, 0x38: 4, 0x7F: 8, 0x32: 1, 0x3B: 4, 0x3E: 8, 0x3D: 8, 0x3A: 4, 0x3C: 8, 0x7A: 4}[t]
            b = self.take(n)
            if t == 0x3E: return struct.unpack('<d', b)[0]
            if t == 0x3D:
                days, t300 = struct.unpack('<iI', b)
                return date_text(EPOCH1900 + days, round(t300 * 100_000 / 3))
            return int.from_bytes(b, 'little', signed=t != 0x30)
        if t in (0x28, 0x29, 0x2A, 0x2B):                          # DATE TIME DATETIME2 DATETIMEOFFSET
            scale = self.u8() if t != 0x28 else 0
            n = self.u8()
            if n == 0:
                return None
            b = self.take(n)
            if t == 0x28:
                return date_text(EPOCH0001 + int.from_bytes(b, 'little'), 0)[:10]
            tl = 3 if scale <= 2 else 4 if scale <= 4 else 5
            ticks = int.from_bytes(b[:tl], 'little') * 10 ** (7 - scale)
            if t == 0x29:
                return date_text(EPOCH0001, ticks)[11:]
            return date_text(EPOCH0001 + int.from_bytes(b[tl:tl + 3], 'little'), ticks)
        if t in (0xE7, 0xA7, 0xEF, 0xAF, 0xA5, 0xAD):                # NVARCHAR VARCHAR NCHAR CHAR VARBINARY BINARY
            maxlen = self.u16()
            if t not in (0xA5, 0xAD):
                self.take(5)
            if maxlen == 0xFFFF:
                data = self.plp()
            else:
                n = self.u16()
                data = None if n == 0xFFFF else self.take(n)
            if data is None:
                return None
            if t in (0xE7, 0xEF): return bytes(data).decode('utf-16-le')
            if t in (0xA7, 0xAF): return bytes(data).decode('cp1252')
            return bytes(data)
        if t in (0x63, 0x23, 0x22):                                  # NTEXT TEXT IMAGE
            self.u32()
            if t != 0x22:
                self.take(5)
            n = self.u32()
            if n == 0xFFFFFFFF:
                return None
            data = self.take(n)
            return bytes(data) if t == 0x22 else bytes(data).decode('utf-16-le' if t == 0x63 else 'cp1252')
        if t == 0xF1:                                                # XML
            if self.u8():
                self.bvarchar(); self.bvarchar(); self.usvarchar()
            data = self.plp()
            if data is None:
                return None
            if data[:2] == b'\xff\xfe':
                data = data[2:]
            return bytes(data).decode('utf-16-le')
        raise SqlError(8016, 'The incoming tabular data stream (TDS) remote procedure call (RPC) protocol stream is '
                             'incorrect. Parameter type 0x%02X is not supported here.' % t)


# ----------------------------------------------------------------------------------------------
# Transport: TDS packets over TCP, TLS (handshake carried in PRELOGIN packets), SMP (MARS).
class Transport:
    def __init__(self, sock):
        self.sock = sock
        self.tls = None
        self.inb = self.outb = None
        self.buf = bytearray()

    def recv_raw(self, n):
        while len(self.buf) < n:
            if self.tls is None:
                chunk = self.sock.recv(65536)
            else:
                try:
                    chunk = self.tls.read(65536)
                except ssl.SSLWantReadError:
                    data = self.sock.recv(65536)
                    if not data:
                        raise EOFError
                    self.inb.write(data)
                    continue
                except ssl.SSLZeroReturnError:
                    chunk = b''
            if not chunk:
                raise EOFError
            self.buf += chunk
        out = bytes(self.buf[:n])
        del self.buf[:n]
        return out

    def send_raw(self, data):
        if self.tls is None:
            self.sock.sendall(data)
        else:
            self.tls.write(data)
            self.sock.sendall(self.outb.read())

    def read_packet(self):
        h = self.recv_raw(8)
        ptype, status, length = h[0], h[1], struct.unpack('>H', h[2:4])[0]
        return ptype, status, self.recv_raw(length - 8)

    def start_tls(self, ctx):
        """TLS handshake whose records travel inside TDS PRELOGIN packets."""
        self.inb, self.outb = ssl.MemoryBIO(), ssl.MemoryBIO()
        tls = ctx.wrap_bio(self.inb, self.outb, server_side=True)
        while True:
            try:
                tls.do_handshake()
                done = True
            except ssl.SSLWantReadError:
                done = False
            pending = self.outb.read()
            while pending:
                chunk, pending = pending[:4000], pending[4000:]
                self.sock.sendall(bytes([0x12, 1]) + struct.pack('>HHBB', len(chunk) + 8, 0, 0, 0) + chunk)
            if done:
                break
            ptype, status, payload = self.read_packet()
            self.inb.write(payload)
        self.tls = tls


def tds_packets(ptype, data, size, spid=0):
    out, pid = [], 1
    step = size - 8
    for i in range(0, max(len(data), 1), step):
        chunk = data[i:i + step]
        last = i + step >= len(data)
        out.append(bytes([ptype, 1 if last else 0]) + struct.pack('>HHBB', len(chunk) + 8, spid, pid % 256, 0) + chunk)
        pid += 1
    return out


def done(token, status, curcmd, count):
    return bytes([token]) + struct.pack('<HHQ', status | (0x10 if count is not None else 0), curcmd, count or 0)


def error_token(e, proc=''):
    body = struct.pack('<iBB', e.number, e.state, e.klass) + usvarchar(e.message) + bvarchar('SOLRATO') + bvarchar(proc) + struct.pack('<i', 1)
    return b'\xaa' + struct.pack('<H', len(body)) + body


def envchange(kind, new, old):
    body = bytes([kind]) + new + old
    return b'\xe3' + struct.pack('<H', len(body)) + body


CURCMD = {'SELECT': 0xC1, 'INSERT': 0xC3, 'DELETE': 0xC4, 'UPDATE': 0xC5}


class Connection(threading.Thread):
    def __init__(self, server, sock):
        super().__init__(daemon=True)
        self.server, self.t = server, Transport(sock)
        self.session = None
        self.packet_size = 4096
        self.smp = False
        self.smp_state = {}     # sid -> [seq sent, buffer]

    def run(self):
        try:
            self.prelogin()
            self.login()
            while True:
                self.serve_one()
        except (EOFError, ConnectionError, ssl.SSLError, OSError):
            pass
        except Exception as e:   # a fault here ends this connection only
            import traceback
            traceback.print_exc()
        finally:
            if self.session:
                try:
                    self.session.rollback()
                    self.session.db.close()
                except Exception:
                    pass
            try:
                self.t.sock.close()
            except OSError:
                pass

    def prelogin(self):
        ptype, status, payload = self.t.read_packet()
        if ptype != 0x12:
            raise EOFError
        opts, r = {}, Reader(payload)
        while True:
            tok = r.u8()
            if tok == 0xFF:
                break
            off, ln = struct.unpack('>HH', r.take(4))
            opts[tok] = payload[off:off + ln]
        log('prelogin', opts)
        encrypt = opts.get(1, b'\x02')[0]
        answer = [(0, bytes([12, 0, 0x07, 0xD0, 0, 0])), (1, bytes([1 if encrypt in (1, 3) else 0 if encrypt == 0 else 2])),
                  (2, b'\x00'), (3, b''), (4, bytes([opts.get(4, b'\x00')[0]]))]
        head, body, off = bytearray(), bytearray(), 5 * len(answer) + 1
        for tok, val in answer:
            head += bytes([tok]) + struct.pack('>HH', off + len(body), len(val))
            body += val
        for p in tds_packets(0x04, bytes(head) + b'\xff' + bytes(body), 4096):
            self.t.send_raw(p)
        if encrypt in (0, 1, 3):
            ctx = ssl.SSLContext(ssl.PROTOCOL_TLS_SERVER)
            ctx.maximum_version = ssl.TLSVersion.TLSv1_2
            ctx.load_cert_chain(self.server.cert, self.server.key)
            ctx.num_tickets = 0
            self.t.start_tls(ctx)

    def login(self):
        data = bytearray()
        while True:
            ptype, status, payload = self.t.read_packet()
            data += payload
            if status & 1:
                break
        r = Reader(bytes(data))
        self.packet_size = max(512, min(struct.unpack('<I', data[8:12])[0], 32767))

        def field(pos, pw=False):
            off, ln = struct.unpack('<HH', data[pos:pos + 4])
            b = bytearray(data[off:off + 2 * ln])
            if pw:
                b = bytearray(((x ^ 0xA5) >> 4 | ((x ^ 0xA5) & 0x0F) << 4) for x in b)
            return bytes(b).decode('utf-16-le')
        user, database = field(40), field(68) or 'X100'
        log('login', user, database, 'packet size', self.packet_size)
        self.session = Session(self.server, user)
        out = bytearray()
        out += envchange(1, bvarchar(database), bvarchar('master'))
        out += envchange(7, bytes([5]) + COLLATION, b'\x00')
        ack = bytes([1, 0x74, 0, 0, 4]) + bvarchar('Microsoft SQL Server') + bytes([12, 0, 0x07, 0xD0])
        out += b'\xad' + struct.pack('<H', len(ack)) + ack
        out += envchange(4, bvarchar(str(self.packet_size)), bvarchar('4096'))
        if data[27] & 0x10:            # fExtension: no feature is taken
            out += b'\xae\xff'
        out += done(0xFD, 0, 0, None)
        for p in tds_packets(0x04, bytes(out), 4096):
            self.t.send_raw(p)

    # -- SMP (MARS)
    def smp_send(self, sid, flags, payload=b''):
        st = self.smp_state.setdefault(sid, [0, 0, bytearray()])
        seq = st[0]
        if flags == 0x08:
            st[0] += 1
        self.t.send_raw(struct.pack('<BBHIII', 0x53, flags, sid, 16 + len(payload), seq, st[1] + 64) + payload)

    def serve_one(self):
        first = self.t.recv_raw(1)
        if first[0] == 0x53:
            self.smp = True
            h = first + self.t.recv_raw(15)
            _, flags, sid, length, seq, wnd = struct.unpack('<BBHIII', h)
            payload = self.t.recv_raw(length - 16)
            st = self.smp_state.setdefault(sid, [0, 0, bytearray()])
            if flags == 0x08:
                st[1] = seq
                st[2] += payload
                self.process_buffer(sid)
            elif flags == 0x04:
                self.smp_state.pop(sid, None)
                self.t.send_raw(struct.pack('<BBHIII', 0x53, 0x04, sid, 16, st[0], st[1] + 64))
            return
        rest = self.t.recv_raw(7)
        h = first + rest
        length = struct.unpack('>H', h[2:4])[0]
        st = self.smp_state.setdefault(None, [0, 0, bytearray()])
        st[2] += h + self.t.recv_raw(length - 8)
        self.process_buffer(None)

    def process_buffer(self, sid):
        """Moves the complete TDS packets of a session's buffer into its message; handles a finished message."""
        st = self.smp_state[sid]
        buf = st[2]
        while len(buf) >= 8:
            length = struct.unpack('>H', buf[2:4])[0]
            if len(buf) < length:
                break
            if len(st) == 3:
                st += [bytearray(), 0]
            st[3] += buf[8:length]
            st[4] |= buf[1]
            eom = buf[1] & 1
            ptype = buf[0]
            del buf[:length]
            if eom:
                msg, status = bytes(st[3]), st[4]
                st[3], st[4] = bytearray(), 0
                out = self.handle(ptype, status, msg)
                for p in tds_packets(0x04, out, self.packet_size):
                    if sid is None:
                        self.t.send_raw(p)
                    else:
                        self.smp_send(sid, 0x08, p)
                return
        if sid is not None:
            self.smp_send(sid, 0x02)

    # -- requests
    def handle(self, ptype, status, msg):
        s = self.session
        if status & 0x18:                       # reset connection (a pooled connection reused)
            if status & 0x08:
                s.rollback()
            s.fmtonly = s.browse = False
        if ptype == 0x06:
            return done(0xFD, 0x20, 0, None)
        r = Reader(msg)
        if ptype in (0x01, 0x03, 0x0E) and len(msg) >= 4:
            total = struct.unpack('<I', msg[:4])[0]
            if 4 <= total <= len(msg):
                r.p = total
        out = bytearray()
        tran_before = s.in_tran
        try:
            if ptype == 0x01:
                text = msg[r.p:].decode('utf-16-le')
                log('batch', text)
                self.run_batch(text, NoCaseParams(), out, rpc=False)
            elif ptype == 0x03:
                self.rpc(r, out)
            elif ptype == 0x0E:
                self.tm(r, out)
            else:
                raise SqlError(4002, 'The incoming tabular data stream (TDS) protocol stream is incorrect.')
        except SqlError as e:
            log('error', e.number, e.message)
            out += error_token(e)
            out += done(0xFD, 0x02, 0, None)
        if tran_before and not s.in_tran and ptype != 0x0E:
            out[:0] = envchange(10, b'\x00', b'\x08' + struct.pack('<Q', s.tran_id))
        return bytes(out)

    def run_batch(self, text, params, out, rpc):
        s = self.session
        stmts = split_statements(text)
        last = len(stmts) - 1
        for i, st in enumerate(stmts):
            if st[0] == 'set':
                if st[1] == 'FMTONLY': s.fmtonly = st[2] == 'ON'
                if st[1] == 'NO_BROWSETABLE': s.browse = st[2] == 'ON'
                out += done(0xFF if rpc else 0xFD, 0x01 if (i < last or rpc) else 0, 0xB9, None)
                continue
            try:
                kind, count = s.execute(st[1], params, out)
            except SqlError as e:
                log('error', e.number, e.message)
                out += error_token(e)
                out += done(0xFF if rpc else 0xFD, 0x02 | (0x01 if rpc else 0), 0, None)
                return False
            out += done(0xFF if rpc else 0xFD, 0x01 if (i < last or rpc) else 0, CURCMD.get(kind, 0xC1), count)
        if not stmts and not rpc:
            out += done(0xFD, 0, 0, None)
        return True

    def rpc(self, r, out):
        n = r.u16()
        if n == 0xFFFF:
            proc = {10: 'sp_executesql', 12: 'sp_prepexec', 13: 'sp_execute'}.get(r.u16(), 'sp_?')
        else:
            proc = r.take(2 * n).decode('utf-16-le')
        r.u16()
        params = []
        while r.more():
            name = r.bvarchar()
            flags = r.u8()
            params.append((name, r.value()))
        log('rpc', proc, params[:2], [(k, (v[:40] if isinstance(v, (bytes, str)) else v)) for k, v in params[2:]])
        ok = True
        if proc.lower() == 'sp_executesql':
            values = NoCaseParams((k.lstrip('@').upper(), v) for k, v in params[2:])
            ok = self.run_batch(params[0][1], values, out, rpc=True)
        else:
            body = self.session.db.execute('SELECT body FROM sys_procedures WHERE name=?', (ident(proc),)).fetchone()
            if body is None:
                raise SqlError(2812, "Could not find stored procedure '%s'." % proc)
            values = NoCaseParams((k.lstrip('@').upper(), v) for k, v in params)
            ok = self.run_batch(body[0], values, out, rpc=True)
        out += b'\x79' + struct.pack('<i', 0 if ok else -6)
        out += done(0xFE, 0 if ok else 0x02, 0xE0, None)

    def tm(self, r, out):
        s = self.session
        req = r.u16()
        if req == 5:            # begin
            s.begin()
            out += envchange(8, b'\x08' + struct.pack('<Q', s.tran_id), b'\x00')
        elif req in (7, 8):     # commit / rollback
            tid = s.tran_id
            s.commit() if req == 7 else s.rollback()
            out += envchange(9 if req == 7 else 10, b'\x00', b'\x08' + struct.pack('<Q', tid))
        elif req == 0:          # DTC address: none
            out += b'\x81\x01\x00' + struct.pack('<IH', 0, 1) + bytes([0xA5]) + struct.pack('<H', 0xFFFF) + bvarchar('Address')
        out += done(0xFD, 0, 0, None)


class Server:
    def __init__(self, args):
        self.dbpath = args.db
        self.cert, self.key = args.cert, args.key or args.cert
        self.admins = [a.strip().lower() for a in args.admins.split(',') if a.strip()]
        self.tran_counter = 0
        if not os.path.exists(self.dbpath):
            os.makedirs(os.path.dirname(os.path.abspath(self.dbpath)), exist_ok=True)
            create_database(self.dbpath, args.schema)
        con = sqlite3.connect(self.dbpath)
        con.execute('PRAGMA journal_mode = WAL')
        self.catalog = load_catalog(con)
        con.close()


def main():
    global VERBOSE
    ap = argparse.ArgumentParser(description='SQL Server stand-in (TDS over sqlite3)')
    ap.add_argument('--port', type=int, default=int(os.environ.get('SOLRATO_SQL_PORT', '14330')))
    ap.add_argument('--db', default=os.path.join(BIN, 'AppData', 'X100.sqlite'))
    ap.add_argument('--schema', default=os.path.join(BIN, 'Schema.sql'))
    ap.add_argument('--cert', default=os.path.join(BIN, 'sqlserver.pem'))
    ap.add_argument('--key', default=None)
    ap.add_argument('--admins', default=os.environ.get('SOLRATO_SQL_ADMINS', 'sa'))
    ap.add_argument('--verbose', action='store_true')
    args = ap.parse_args()
    VERBOSE = args.verbose
    server = Server(args)
    ls = socket.socket(socket.AF_INET, socket.SOCK_STREAM)
    ls.setsockopt(socket.SOL_SOCKET, socket.SO_REUSEADDR, 1)
    ls.bind(('127.0.0.1', args.port))
    ls.listen(16)
    print('listening on 127.0.0.1:%d' % ls.getsockname()[1], flush=True)
    while True:
        sock, _ = ls.accept()
        sock.setsockopt(socket.IPPROTO_TCP, socket.TCP_NODELAY, 1)
        Connection(server, sock).start()


if __name__ == '__main__':
    main()
