/*
 * Stand-in for the Windows "Microsoft Text Driver (*.txt; *.csv)", used only for this
 * project's tests and runs on Linux (Mono + unixODBC). It is not the real driver.
 *
 * It supports what ZENBENO does: Driver={...};Dbq=<folder>;... and SELECT * FROM [<file>],
 * read with Schema.ini (ColNameHeader, Format=TabDelimited/CSVDelimited/Delimited(x)) and
 * the file decoded as Windows-1252 (CharacterSet=ANSI). Every column is text (SQL_VARCHAR),
 * returned through the W (UTF-16) entry points that Mono's System.Data.Odbc calls.
 */
#define _GNU_SOURCE
#include <ctype.h>
#include <dirent.h>
#include <stdio.h>
#include <stdlib.h>
#include <string.h>
#include <sql.h>
#include <sqlext.h>
#include <sqlucode.h>

typedef struct { SQLWCHAR *s; int len; } WStr;          /* UTF-16 text, len in code units */
typedef struct { char err[1600]; } Env;
typedef struct { char err[1600]; char dir[1024]; } Dbc;
typedef struct {
    char err[1600]; Dbc *dbc;
    int ncols, nrows, cur, lastcol; long off;            /* cur: current row, -1 before first */
    WStr *names, *cells;                                 /* cells[row * ncols + col] */
} Stmt;                                                  /* err comes first in each handle */

static const unsigned short cp1252[32] = {
    0x20AC, 0x81, 0x201A, 0x192, 0x201E, 0x2026, 0x2020, 0x2021, 0x2C6, 0x2030, 0x160, 0x2039,
    0x152, 0x8D, 0x17D, 0x8F, 0x90, 0x2018, 0x2019, 0x201C, 0x201D, 0x2022, 0x2013, 0x2014,
    0x2DC, 0x2122, 0x161, 0x203A, 0x153, 0x9D, 0x17E, 0x178 };

static WStr from_ansi(const char *p, int n)
{
    WStr w = { malloc((n + 1) * sizeof(SQLWCHAR)), n };
    for (int i = 0; i < n; i++) {
        unsigned char c = p[i];
        w.s[i] = (c >= 0x80 && c < 0xA0) ? cp1252[c - 0x80] : c;
    }
    w.s[n] = 0;
    return w;
}

/* UTF-16 (len in units, or SQL_NTS) to UTF-8, for connection strings and SQL text. */
static char *to_utf8(const SQLWCHAR *s, int len)
{
    if (len == SQL_NTS) for (len = 0; s[len]; len++) ;
    char *out = malloc(len * 3 + 1), *o = out;
    for (int i = 0; i < len; i++) {
        unsigned c = s[i];
        if (c < 0x80) *o++ = c;
        else if (c < 0x800) { *o++ = 0xC0 | c >> 6; *o++ = 0x80 | (c & 63); }
        else { *o++ = 0xE0 | c >> 12; *o++ = 0x80 | (c >> 6 & 63); *o++ = 0x80 | (c & 63); }
    }
    *o = 0;
    return out;
}

/* Finds name in dir ignoring letter case, as on Windows; writes the full path to out. */
static int find_file(const char *dir, const char *name, char *out, size_t outlen)
{
    DIR *d = opendir(dir);
    struct dirent *e;
    int found = 0;
    if (!d) return 0;
    while (!found && (e = readdir(d)))
        if (strcasecmp(e->d_name, name) == 0) {
            snprintf(out, outlen, "%s/%s", dir, e->d_name);
            found = 1;
        }
    closedir(d);
    return found;
}

static char *trim(char *s)
{
    while (isspace((unsigned char)*s)) s++;
    char *e = s + strlen(s);
    while (e > s && isspace((unsigned char)e[-1])) *--e = 0;
    return s;
}

/* Reads the first [table] section of Schema.ini; keeps the defaults when there is none. */
static void read_schema(const char *dir, const char *table, int *header, char *delim)
{
    char path[2048], line[1024];
    FILE *f;
    int in = 0, seen = 0;
    if (!find_file(dir, "Schema.ini", path, sizeof path) || !(f = fopen(path, "r"))) return;
    while (fgets(line, sizeof line, f)) {
        char *l = trim(line), *eq;
        if (*l == '[') {
            char *end = strchr(l, ']');
            if (end) *end = 0;
            in = !seen && strcasecmp(trim(l + 1), table) == 0;
            seen |= in;
        } else if (in && (eq = strchr(l, '='))) {
            *eq = 0;
            char *key = trim(l), *val = trim(eq + 1);
            if (!strcasecmp(key, "ColNameHeader")) *header = !strcasecmp(val, "True");
            else if (!strcasecmp(key, "Format")) {
                if (!strcasecmp(val, "TabDelimited")) *delim = '\t';
                else if (!strcasecmp(val, "CSVDelimited")) *delim = ',';
                else if (!strncasecmp(val, "Delimited(", 10) && val[10]) *delim = val[10];
            }
        }
    }
    fclose(f);
}

static void free_result(Stmt *st)
{
    for (int i = 0; i < st->ncols; i++) free(st->names[i].s);
    for (long i = 0; i < (long)st->nrows * st->ncols; i++) free(st->cells[i].s);
    free(st->names); free(st->cells);
    st->names = st->cells = NULL;
    st->ncols = st->nrows = 0; st->cur = -1;
}

/* Splits line into at most max cells (max < 0: no limit); returns the cell count. */
static int split(char *line, char delim, WStr *cells, int max)
{
    int n = 0;
    for (char *p = line; max < 0 || n < max; n++) {
        char *e = strchr(p, delim);
        if (cells) cells[n] = from_ansi(p, e ? (int)(e - p) : (int)strlen(p));
        if (!e) { n++; break; }
        p = e + 1;
    }
    return n;
}

static SQLRETURN load_table(Stmt *st, const char *table)
{
    char path[2048], *data;
    int header = 1;
    char delim = strcasestr(table, ".csv") ? ';' : '\t';
    FILE *f;
    long size;
    free_result(st);
    read_schema(st->dbc->dir, table, &header, &delim);
    if (!find_file(st->dbc->dir, table, path, sizeof path) || !(f = fopen(path, "rb"))) {
        snprintf(st->err, sizeof st->err, "Could not find file '%s/%s'.", st->dbc->dir, table);
        return SQL_ERROR;
    }
    fseek(f, 0, SEEK_END); size = ftell(f); rewind(f);
    data = malloc(size + 1);
    size = (long)fread(data, 1, size, f); data[size] = 0;
    fclose(f);

    /* Cut into non-empty lines without the trailing \r. */
    int n = 0, cap = 16;
    char **row = malloc(cap * sizeof *row);
    for (char *p = data, *e; p && *p; p = e ? e + 1 : NULL) {
        if ((e = strchr(p, '\n'))) *e = 0;
        size_t l = strlen(p);
        if (l && p[l - 1] == '\r') p[l - 1] = 0;
        if (!*p) continue;
        if (n == cap) row = realloc(row, (cap *= 2) * sizeof *row);
        row[n++] = p;
    }
    if (header && n > 0) st->ncols = split(row[0], delim, NULL, -1);
    else for (int i = 0; i < n; i++) { int c = split(row[i], delim, NULL, -1); if (c > st->ncols) st->ncols = c; }
    st->names = calloc(st->ncols, sizeof(WStr));
    if (header && n > 0) split(row[0], delim, st->names, -1);
    for (int c = 0; c < st->ncols; c++) {
        char name[32];
        if (header && n > 0 && st->names[c].len) continue;
        free(st->names[c].s);
        snprintf(name, sizeof name, header ? "NoName" : "F%d", c + 1);
        st->names[c] = from_ansi(name, (int)strlen(name));
    }
    int first = header ? 1 : 0;
    st->nrows = n > first ? n - first : 0;
    st->cells = calloc((size_t)st->nrows * st->ncols + 1, sizeof(WStr));
    for (int r = 0; r < st->nrows; r++) {
        WStr *cells = st->cells + (size_t)r * st->ncols;
        int got = split(row[r + first], delim, cells, st->ncols);
        for (int c = got; c < st->ncols; c++) cells[c] = from_ansi("", 0);
    }
    free(row); free(data);
    return SQL_SUCCESS;
}

SQLRETURN SQL_API SQLAllocHandle(SQLSMALLINT type, SQLHANDLE in, SQLHANDLE *out)
{
    if (type == SQL_HANDLE_ENV) *out = calloc(1, sizeof(Env));
    else if (type == SQL_HANDLE_DBC) *out = calloc(1, sizeof(Dbc));
    else if (type == SQL_HANDLE_STMT) {
        Stmt *st = calloc(1, sizeof(Stmt));
        st->dbc = in; st->cur = -1;
        *out = st;
    } else return SQL_ERROR;
    return SQL_SUCCESS;
}

SQLRETURN SQL_API SQLSetEnvAttr(SQLHENV env, SQLINTEGER attr, SQLPOINTER val, SQLINTEGER len)
{ return SQL_SUCCESS; }

SQLRETURN SQL_API SQLDriverConnectW(SQLHDBC hdbc, SQLHWND hwnd, SQLWCHAR *in, SQLSMALLINT inlen,
    SQLWCHAR *out, SQLSMALLINT outmax, SQLSMALLINT *outlen, SQLUSMALLINT completion)
{
    Dbc *dbc = hdbc;
    char *cs = to_utf8(in, inlen), *p = strcasestr(cs, "Dbq=");
    int n = 0;
    if (p) for (p += 4; *p && *p != ';' && n < (int)sizeof dbc->dir - 1; p++)
        dbc->dir[n++] = *p == '\\' ? '/' : *p;
    while (n > 1 && dbc->dir[n - 1] == '/') n--;
    dbc->dir[n] = 0;
    if (!n) strcpy(dbc->dir, ".");
    free(cs);
    if (inlen == SQL_NTS) for (inlen = 0; in[inlen]; inlen++) ;
    if (out && outmax > 0) {
        int k = inlen < outmax - 1 ? inlen : outmax - 1;
        memcpy(out, in, k * sizeof(SQLWCHAR)); out[k] = 0;
    }
    if (outlen) *outlen = inlen;
    return SQL_SUCCESS;
}

SQLRETURN SQL_API SQLExecDirectW(SQLHSTMT hstmt, SQLWCHAR *text, SQLINTEGER len)
{
    Stmt *st = hstmt;
    char *sql = to_utf8(text, len), *b = strchr(sql, '['), *e = b ? strchr(b, ']') : NULL;
    SQLRETURN rc;
    if (!b || !e) {
        snprintf(st->err, sizeof st->err, "Only SELECT * FROM [file] is supported.");
        free(sql);
        return SQL_ERROR;
    }
    *e = 0;
    rc = load_table(st, b + 1);
    free(sql);
    return rc;
}

SQLRETURN SQL_API SQLNumResultCols(SQLHSTMT hstmt, SQLSMALLINT *n)
{ *n = ((Stmt *)hstmt)->ncols; return SQL_SUCCESS; }

SQLRETURN SQL_API SQLRowCount(SQLHSTMT hstmt, SQLLEN *n)
{ *n = ((Stmt *)hstmt)->nrows; return SQL_SUCCESS; }

SQLRETURN SQL_API SQLColAttributeW(SQLHSTMT hstmt, SQLUSMALLINT col, SQLUSMALLINT field,
    SQLPOINTER chr, SQLSMALLINT buflen, SQLSMALLINT *strlen_, SQLLEN *num)
{
    Stmt *st = hstmt;
    if (col < 1 || col > st->ncols) return SQL_ERROR;
    if (field == SQL_DESC_NAME || field == SQL_COLUMN_NAME || field == SQL_DESC_LABEL) {
        WStr *w = &st->names[col - 1];
        int k = buflen / 2 - 1 < w->len ? buflen / 2 - 1 : w->len;
        if (chr && k >= 0) { memcpy(chr, w->s, k * sizeof(SQLWCHAR)); ((SQLWCHAR *)chr)[k] = 0; }
        if (strlen_) *strlen_ = w->len * sizeof(SQLWCHAR);
    } else if (num) {
        *num = (field == SQL_DESC_CONCISE_TYPE || field == SQL_DESC_TYPE) ? SQL_VARCHAR : 0;
    }
    return SQL_SUCCESS;
}

SQLRETURN SQL_API SQLFetch(SQLHSTMT hstmt)
{
    Stmt *st = hstmt;
    if (st->cur + 1 >= st->nrows) { st->cur = st->nrows; return SQL_NO_DATA; }
    st->cur++; st->lastcol = 0; st->off = 0;
    return SQL_SUCCESS;
}

/* Returns the value as UTF-16 in pieces: each call continues where the last one stopped. */
SQLRETURN SQL_API SQLGetData(SQLHSTMT hstmt, SQLUSMALLINT col, SQLSMALLINT ctype,
    SQLPOINTER buf, SQLLEN buflen, SQLLEN *ind)
{
    Stmt *st = hstmt;
    if (st->cur < 0 || st->cur >= st->nrows || col < 1 || col > st->ncols) return SQL_ERROR;
    WStr *w = &st->cells[(size_t)st->cur * st->ncols + col - 1];
    if (col != st->lastcol) { st->lastcol = col; st->off = 0; }
    else if (st->off >= w->len) return SQL_NO_DATA;
    long left = w->len - st->off, room = buflen / 2 - 1, k = left < room ? left : room;
    if (ind) *ind = left * sizeof(SQLWCHAR);
    if (buf && k >= 0) { memcpy(buf, w->s + st->off, k * sizeof(SQLWCHAR)); ((SQLWCHAR *)buf)[k] = 0; }
    st->off += k > 0 ? k : 0;                    /* an empty value is returned once too */
    return k < left ? SQL_SUCCESS_WITH_INFO : SQL_SUCCESS;
}

SQLRETURN SQL_API SQLFreeStmt(SQLHSTMT hstmt, SQLUSMALLINT option)
{
    if (option == SQL_CLOSE || option == SQL_DROP) free_result(hstmt);
    if (option == SQL_DROP) free(hstmt);
    return SQL_SUCCESS;
}

/* No call to SQLFreeStmt here: that name would resolve to the driver manager's own. */
SQLRETURN SQL_API SQLFreeHandle(SQLSMALLINT type, SQLHANDLE h)
{
    if (type == SQL_HANDLE_STMT) free_result(h);
    free(h);
    return SQL_SUCCESS;
}

SQLRETURN SQL_API SQLDisconnect(SQLHDBC hdbc) { return SQL_SUCCESS; }

SQLRETURN SQL_API SQLGetInfoW(SQLHDBC hdbc, SQLUSMALLINT type, SQLPOINTER val,
    SQLSMALLINT buflen, SQLSMALLINT *len)
{
    static const SQLWCHAR ver[] = { '0', '3', '.', '0', '0', 0 };
    if (type == SQL_DRIVER_ODBC_VER) {
        if (val && buflen >= (SQLSMALLINT)sizeof ver) memcpy(val, ver, sizeof ver);
        if (len) *len = sizeof ver - sizeof(SQLWCHAR);
    } else {
        if (val && buflen >= 4) memset(val, 0, 4);
        if (len) *len = 0;
    }
    return SQL_SUCCESS;
}

/* Mono asks SQL_ATTR_CONNECTION_DEAD after an error: the connection is never dead. */
SQLRETURN SQL_API SQLGetConnectAttrW(SQLHDBC hdbc, SQLINTEGER attr, SQLPOINTER val,
    SQLINTEGER buflen, SQLINTEGER *len)
{
    if (val) *(SQLUINTEGER *)val = attr == SQL_ATTR_CONNECTION_DEAD ? SQL_CD_FALSE : 0;
    if (len) *len = sizeof(SQLUINTEGER);
    return SQL_SUCCESS;
}

SQLRETURN SQL_API SQLSetStmtAttrW(SQLHSTMT hstmt, SQLINTEGER attr, SQLPOINTER val, SQLINTEGER len)
{ return SQL_SUCCESS; }

SQLRETURN SQL_API SQLMoreResults(SQLHSTMT hstmt) { return SQL_NO_DATA; }

/* Hands out the handle's last error once (each handle struct starts with its err text). */
static SQLRETURN last_error(SQLHANDLE h, SQLWCHAR *state, SQLINTEGER *native,
    SQLWCHAR *msg, SQLSMALLINT buflen, SQLSMALLINT *len)
{
    char *err = h ? (char *)h : NULL;
    if (!err || !*err) return SQL_NO_DATA;
    int n = (int)strlen(err), k = n < buflen - 1 ? n : buflen - 1;
    if (state) for (int i = 0; i < 6; i++) state[i] = "HY000"[i];
    if (native) *native = 0;
    for (int i = 0; msg && i < k; i++) msg[i] = (unsigned char)err[i];
    if (msg && k >= 0) msg[k] = 0;
    if (len) *len = n;
    *err = 0;
    return SQL_SUCCESS;
}

SQLRETURN SQL_API SQLErrorW(SQLHENV env, SQLHDBC dbc, SQLHSTMT stmt, SQLWCHAR *state,
    SQLINTEGER *native, SQLWCHAR *msg, SQLSMALLINT buflen, SQLSMALLINT *len)
{ return last_error(stmt ? stmt : dbc ? dbc : env, state, native, msg, buflen, len); }

SQLRETURN SQL_API SQLGetDiagRecW(SQLSMALLINT type, SQLHANDLE h, SQLSMALLINT rec, SQLWCHAR *state,
    SQLINTEGER *native, SQLWCHAR *msg, SQLSMALLINT buflen, SQLSMALLINT *len)
{ return rec == 1 ? last_error(h, state, native, msg, buflen, len) : SQL_NO_DATA; }
