/*
 * Stands in for the HSMS driver dshdr2-64.dll (built as libdshdr2-64.so, mapped by CYVADOR.dll.config).
 * Written from its callers (001 HSMS.cs, WinAPI.cs, MsgSendReq.cs, MsgRecvReq.cs; class_DriverIF in
 * 001 class_DriverIF.cs and 002 HsmsDrv.cs): SECS-II item encoding/decoding in the caller's DSHMSG
 * buffer and HSMS (SEMI E37, single session) over TCP: select, data, linktest, deselect, separate, system bytes, T3/T5/T6/T7/T8.
 *
 * Definition file (D_StartDriver), one "KEY = value" a line, '#' or '//' starts a comment:
 *   ROLE = EQUIPMENT | HOST      CONNECT = PASSIVE | ACTIVE     ADDRESS = 127.0.0.1   PORT = 5000
 *   SESSION = 0 (device id)      PORT_NO = 0, DEVICE_NO = 0 (the numbers D_StartPort/D_StartDevice get)
 *   T3 T5 T6 T7 T8 = seconds     LINKTEST = seconds between linktests (0 = none)
 */
#include <arpa/inet.h>
#include <errno.h>
#include <netinet/in.h>
#include <netinet/tcp.h>
#include <poll.h>
#include <pthread.h>
#include <stdint.h>
#include <stdio.h>
#include <stdlib.h>
#include <string.h>
#include <strings.h>
#include <sys/socket.h>
#include <time.h>
#include <unistd.h>

#define EXPORT __attribute__((visibility("default")))

/* DSHMSG as 001 WinAPI.cs lays it out (x64). txtc/work2 keep the put capacity (never read by callers). */
typedef struct {
	int stream, function, wbit, length;
	unsigned char *buffer;
	int error, next;
	void *txtp;
	int txtc;
	unsigned char *work1;
	void *work2;
} DSHMSG;

enum { EI_POLL_TRUE = 1, EI_ERROR = -1, EI_DVR_NOT_OPENED = -2,
	EI_DEVICE_NOT_OPENED = -4, EI_DEVICE_UNDEFINED = -6, EI_PORT_NOT_OPENED = -7, EI_PORT_UNDEFINED = -9,
	EI_POLL_FALSE = -10, EI_SEND_FAIL = -11, EI_TRID_BUSY = -12, EI_TRID_NOT_FOUND = -13, EI_TR_TIMEOUT = -14,
	EI_ABORT = -15, EI_DATA_ITEM_ERR = -16, EI_TYPE_ERR = -17, EI_ARRAY_SIZE_ERR = -19, EI_MSG_FORMAT_ERR = -20, EI_MSG_SIZE_ERR = -21 };
#define ICODE_L 0
#define ICODE_END 61

/* ---------------------------------------------------------------- SECS-II items */
static int esize(int icode)
{
	switch (icode) {
	case ICODE_L: return 0;
	case 8: case 9: case 16: case 17: case 25: case 41: return 1;
	case 26: case 42: return 2;
	case 28: case 36: case 44: return 4;
	case 24: case 32: case 40: return 8;
	}
	return EI_TYPE_ERR;
}

EXPORT int D_GetItemCodeSize(int icode) { return esize(icode); }

EXPORT int D_InitItemPut(DSHMSG *m)
{
	/* length is the capacity on entry; a second init of the same buffer keeps the capacity stored first */
	if (!(m->work2 == m->buffer && m->buffer && m->txtc > 0))
		m->txtc = m->buffer ? m->length : 0;
	m->work2 = m->buffer;
	m->length = 0;
	return 0;
}

EXPORT int D_PutItem(DSHMSG *m, int icode, const void *data, int n)
{
	int es = esize(icode), len, nl, i, k;
	unsigned char *p;
	if (es < 0) return EI_TYPE_ERR;
	if (n < 0 || (n > 0 && es > 0 && !data)) return EI_DATA_ITEM_ERR;
	if ((icode == 16 || icode == 17) && n > 0)
		n = (int)strnlen((const char *)data, n);   /* never read past the string's end */
	len = es ? n * es : n;
	if (len > 0xFFFFFF) return EI_MSG_SIZE_ERR;
	nl = len > 0xFFFF ? 3 : len > 0xFF ? 2 : 1;
	if (!m->buffer || m->length < 0 || m->length + 1 + nl + (es ? len : 0) > m->txtc) return EI_MSG_SIZE_ERR;
	p = m->buffer + m->length;
	*p++ = (unsigned char)(icode << 2 | nl);
	for (i = nl - 1; i >= 0; i--) *p++ = (unsigned char)(len >> (8 * i));
	if (es) for (i = 0; i < n; i++)            /* native (little-endian) to big-endian */
		for (k = 0; k < es; k++) *p++ = ((const unsigned char *)data)[i * es + es - 1 - k];
	m->length = (int)(p - m->buffer);
	return n;                                   /* callers read the element count (L: children) */
}

/* header of the item at q: sets format code, data length and header size; <0 if it leaves the buffer */
static int item_at(const DSHMSG *m, const unsigned char *q, int *fmt, int *len, int *hl)
{
	const unsigned char *end = m->buffer + m->length;
	int nl, i;
	if (!m->buffer || q < m->buffer || q >= end) return -1;
	*fmt = q[0] >> 2; nl = q[0] & 3;
	if (q + 1 + nl > end) return -1;
	for (*len = 0, i = 1; i <= nl; i++) *len = *len << 8 | q[i];
	*hl = 1 + nl;
	if (*fmt != ICODE_L && q + *hl + *len > end) return -1;
	return 0;
}

static void set_next(DSHMSG *m, unsigned char *q)
{
	int f, l, h;
	m->work1 = q;
	m->next = item_at(m, q, &f, &l, &h) == 0 ? f : ICODE_END;
}

EXPORT int D_InitItemGet(DSHMSG *m)
{
	set_next(m, m->length > 0 ? m->buffer : NULL);
	if (m->length <= 0) m->work1 = m->buffer;
	return 0;
}

EXPORT int D_GetItem(DSHMSG *m, int icode, void *data, int size)
{
	int fmt, len, hl, es = esize(icode), n, i, k;
	unsigned char *q = m->work1;
	if (m->next == ICODE_END || item_at(m, q, &fmt, &len, &hl) < 0) return EI_MSG_FORMAT_ERR;
	if (es < 0 || fmt != icode) return EI_TYPE_ERR;
	if (icode == ICODE_L) { set_next(m, q + hl); return len; }
	if (len % es) return EI_MSG_FORMAT_ERR;
	/* size: bytes the caller's buffer holds (a scalar's 1 holds one element); an item that does not fit is refused */
	if (len > (size < es ? es : size)) return EI_ARRAY_SIZE_ERR;
	n = len / es;
	if (data) for (i = 0; i < n; i++)          /* big-endian to native */
		for (k = 0; k < es; k++) ((unsigned char *)data)[i * es + k] = q[hl + i * es + es - 1 - k];
	if (data && (icode == 16 || icode == 17) && n < size) ((char *)data)[n] = 0;   /* text ends where room allows */
	set_next(m, q + hl + len);
	return n;
}

EXPORT void *dsh_to_ptr(DSHMSG *m) { return m; }

/* ---------------------------------------------------------------- driver state */
#define MAXTR 512
enum { T_FREE, T_OUT, T_IN };               /* slot kinds: our request, peer's primary */
typedef struct {
	int kind, trid, stream, function, wbit, len, event, waiting;
	unsigned seq;
	uint32_t sysb;
	unsigned char *body;
	long long due, sent;                      /* T3 deadline of a request waiting for its reply; send time */
} TR;
typedef struct { char datetime[20]; int rs_code, stream, function, p_stream, p_function; unsigned char p_sybt[4]; } S9INFO;

static pthread_mutex_t mx = PTHREAD_MUTEX_INITIALIZER;  /* guards everything below, sends included */
static TR tr[MAXTR];
static int started, port_open, dev_open, run, conn = -1, lsn = -1, selected, fpt_flag;
static pthread_t io;
static unsigned evseq;
static int next_trid = 1;
static uint32_t next_sysb = 1;
static struct { int host, active, port, session, port_no, dev_no, t3, t5, t6, t7, t8, linktest; char addr[64]; } cf;
static S9INFO s9[64];
static int s9n, s9on;

static long long now_ms(void)
{
	struct timespec ts;
	clock_gettime(CLOCK_MONOTONIC, &ts);
	return ts.tv_sec * 1000LL + ts.tv_nsec / 1000000;
}

static void free_tr(TR *t) { free(t->body); memset(t, 0, sizeof *t); }

static TR *find_tr(int trid)
{
	int i;
	for (i = 0; i < MAXTR; i++) if (tr[i].kind != T_FREE && tr[i].trid == trid) return &tr[i];
	return NULL;
}

static TR *new_tr(int kind)
{
	int i;
	for (i = 0; i < MAXTR; i++) if (tr[i].kind == T_FREE) {
		memset(&tr[i], 0, sizeof tr[i]);
		tr[i].kind = kind;
		tr[i].trid = next_trid;                /* ids only grow, so a late D_FreeTrid never hits a reused id */
		next_trid = next_trid >= 0x3FFFFFFF ? 1 : next_trid + 1;
		return &tr[i];
	}
	return NULL;
}

static void post(TR *t, int ev) { t->event = ev; t->seq = ++evseq; }

static void s9_record(int rs, int f, const unsigned char *h)
{
	time_t now = time(NULL);
	struct tm tm;
	S9INFO *r;
	if (!s9on || s9n >= 64) return;
	r = &s9[s9n++];
	memset(r, 0, sizeof *r);
	localtime_r(&now, &tm);
	strftime(r->datetime, sizeof r->datetime, "%Y%m%d%H%M%S00", &tm);
	r->rs_code = rs; r->stream = 9; r->function = f;
	if (h) { r->p_stream = h[2] & 0x7F; r->p_function = h[3]; memcpy(r->p_sybt, h + 6, 4); }
}

EXPORT void enable_s9fx_collection(void) { pthread_mutex_lock(&mx); s9on = 1; pthread_mutex_unlock(&mx); }
EXPORT void disable_s9fx_collection(void) { pthread_mutex_lock(&mx); s9on = 0; pthread_mutex_unlock(&mx); }
EXPORT void get_s9fx_status(int *mode, int *state, int *count)
{
	pthread_mutex_lock(&mx);
	*mode = s9on; *state = s9on && dev_open; *count = s9n;
	pthread_mutex_unlock(&mx);
}
EXPORT int get_s9fx_list(S9INFO *info)
{
	int r = -1;
	pthread_mutex_lock(&mx);
	if (s9n > 0) { *info = s9[0]; memmove(s9, s9 + 1, --s9n * sizeof *s9); r = 0; }
	pthread_mutex_unlock(&mx);
	return r;
}

/* ---------------------------------------------------------------- HSMS wire */
static void put_hdr(unsigned char *h, int session, int b2, int b3, int stype, uint32_t sysb)
{
	h[0] = session >> 8; h[1] = session; h[2] = b2; h[3] = b3; h[4] = 0; h[5] = stype;
	h[6] = sysb >> 24; h[7] = sysb >> 16; h[8] = sysb >> 8; h[9] = sysb;
}

static int send_all(int fd, const unsigned char *p, size_t n)
{
	while (n > 0) {
		ssize_t k = send(fd, p, n, MSG_NOSIGNAL);
		if (k < 0 && errno == EINTR) continue;
		if (k <= 0) return -1;
		p += k; n -= (size_t)k;
	}
	return 0;
}

/* one whole message (length, header, body) in one write; callers hold mx */
static int send_msg(const unsigned char *h, const unsigned char *body, int len)
{
	unsigned char *f;
	int r, fd = conn;
	if (fd < 0 || len < 0) return -1;
	if (!(f = malloc(14 + (size_t)len))) return -1;
	f[0] = (10 + len) >> 24; f[1] = (10 + len) >> 16; f[2] = (10 + len) >> 8; f[3] = 10 + len;
	memcpy(f + 4, h, 10);
	if (len) memcpy(f + 14, body, len);
	r = send_all(fd, f, 14 + (size_t)len);
	free(f);
	return r;
}

static int send_ctl(int stype, int b3, uint32_t sysb)
{
	unsigned char h[10];
	put_hdr(h, 0xFFFF, 0, b3, stype, sysb);
	return send_msg(h, NULL, 0);
}

/* S9Fx carrying the 10-byte header of the offending message (equipment side only) */
static void send_s9(int f, const unsigned char *head)
{
	unsigned char h[10], b[12] = { 0x21, 10 };
	if (cf.host) return;
	memcpy(b + 2, head, 10);
	put_hdr(h, cf.session, 9, f, 0, next_sysb++);
	send_msg(h, b, 12);
	s9_record(1, f, head);
}

static int read_full(int fd, unsigned char *p, size_t n, int tmo_ms)
{
	while (n > 0) {
		struct pollfd pf = { fd, POLLIN, 0 };
		ssize_t k;
		if (poll(&pf, 1, tmo_ms) <= 0) return -1;   /* T8: gap inside a message */
		k = recv(fd, p, n, 0);
		if (k < 0 && errno == EINTR) continue;
		if (k <= 0) return -1;
		p += k; n -= (size_t)k;
	}
	return 0;
}

/* connection gone: every request still waiting for its reply ends with EI_ABORT */
static void drop_conn(void)
{
	int i;
	if (conn >= 0) close(conn);
	conn = -1;
	selected = 0;
	for (i = 0; i < MAXTR; i++)
		if (tr[i].kind == T_OUT && tr[i].waiting) { tr[i].waiting = 0; post(&tr[i], EI_ABORT); }
}

static void on_data(const unsigned char *h, unsigned char *body, int len)
{
	int i, stream = h[2] & 0x7F, w = h[2] >> 7, func = h[3], session = h[0] << 8 | h[1];
	uint32_t sysb = (uint32_t)h[6] << 24 | h[7] << 16 | h[8] << 8 | h[9];
	TR *t = NULL;
	if (!cf.host && session != cf.session) { send_s9(1, h); free(body); return; }
	if ((func & 1) == 0) {                   /* a reply (or SxF0): only to a request still waiting */
		for (i = 0; i < MAXTR; i++)
			if (tr[i].kind == T_OUT && tr[i].waiting && tr[i].sysb == sysb) { t = &tr[i]; break; }
		if (!t) { free(body); return; }     /* late or unknown reply: dropped */
		t->waiting = 0;
	} else {
		if (stream == 9) s9_record(0, func, len >= 12 && body[0] == 0x21 ? body + 2 : NULL);
		if (!(t = new_tr(T_IN))) { free(body); return; }
		t->sysb = sysb;
	}
	t->stream = stream; t->function = func; t->wbit = w; t->len = len; t->body = body;
	post(t, EI_POLL_TRUE);
}

static void on_message(const unsigned char *h, unsigned char *body, int len, long long *t6_due)
{
	uint32_t sysb = (uint32_t)h[6] << 24 | h[7] << 16 | h[8] << 8 | h[9];
	switch (h[5]) {
	case 0: if (selected) { on_data(h, body, len); return; } break;
	case 1: send_ctl(2, selected ? 1 : 0, sysb); selected = 1; *t6_due = 0; break;      /* select.req */
	case 2: if (h[3] == 0) selected = 1; else drop_conn(); *t6_due = 0; break;         /* select.rsp */
	case 3: send_ctl(4, 0, sysb); selected = 0; break;                                /* deselect.req */
	case 5: send_ctl(6, 0, sysb); break;                                              /* linktest.req */
	case 6: *t6_due = 0; break;                                                       /* linktest.rsp */
	case 9: drop_conn(); break;                                                       /* separate.req */
	case 4: case 7: break;
	default: send_ctl(7, h[5], sysb); break;                                          /* reject */
	}
	free(body);
}

static int nodelay(int fd)
{
	int one = 1;
	setsockopt(fd, IPPROTO_TCP, TCP_NODELAY, &one, sizeof one);
	return fd;
}

static void *io_thread(void *arg)
{
	long long t5_due = 0, t6_due = 0, t7_due = 0, lt_due = 0;
	(void)arg;
	while (run) {
		long long now = now_ms();
		int i;
		pthread_mutex_lock(&mx);
		for (i = 0; i < MAXTR; i++)          /* T3: reply timeout */
			if (tr[i].kind == T_OUT && tr[i].waiting && now >= tr[i].due) {
				unsigned char h[10];
				tr[i].waiting = 0;
				put_hdr(h, cf.session, tr[i].stream | 0x80, tr[i].function, 0, tr[i].sysb);
				if (conn >= 0) send_s9(9, h);
				post(&tr[i], EI_TR_TIMEOUT);
			}
		if (conn >= 0 && ((t6_due && now >= t6_due) || (!selected && t7_due && now >= t7_due))) {
			drop_conn(); t5_due = now + cf.t5;
		}
		if (conn >= 0 && selected && cf.linktest && !t6_due && now >= lt_due) {
			send_ctl(5, 0, next_sysb++); t6_due = now + cf.t6; lt_due = now + cf.linktest;
		}
		if (conn < 0 && cf.active && now >= t5_due) {
			struct sockaddr_in a = { .sin_family = AF_INET, .sin_port = htons(cf.port) };
			int fd = socket(AF_INET, SOCK_STREAM, 0);
			inet_pton(AF_INET, cf.addr, &a.sin_addr);
			pthread_mutex_unlock(&mx);
			if (fd >= 0 && connect(fd, (struct sockaddr *)&a, sizeof a) == 0) {
				pthread_mutex_lock(&mx);
				conn = nodelay(fd); selected = 0; t7_due = 0; lt_due = now + cf.linktest;
				if (send_ctl(1, 0, next_sysb++) == 0) t6_due = now + cf.t6; else drop_conn();
			} else {
				if (fd >= 0) close(fd);
				pthread_mutex_lock(&mx);
				t5_due = now + cf.t5;
			}
		}
		{
			struct pollfd pf = { conn >= 0 ? conn : lsn, POLLIN, 0 };
			int fd = pf.fd;
			pthread_mutex_unlock(&mx);
			if (fd < 0) { usleep(100000); continue; }
			if (poll(&pf, 1, 50) <= 0) continue;
			pthread_mutex_lock(&mx);
			if (fd == lsn && conn < 0) {          /* passive: take the connection */
				int c = accept(lsn, NULL, NULL);
				if (c >= 0) { conn = nodelay(c); selected = 0; t6_due = 0; t7_due = now + cf.t7; lt_due = now + cf.linktest; }
			} else if (fd == conn) {
				unsigned char lb[4], h[10], *body = NULL;
				uint32_t n;
				pthread_mutex_unlock(&mx);
				int ok = read_full(fd, lb, 4, cf.t8) == 0;
				n = (uint32_t)lb[0] << 24 | lb[1] << 16 | lb[2] << 8 | lb[3];
				ok = ok && n >= 10 && n < (1u << 24) && read_full(fd, h, 10, cf.t8) == 0;
				ok = ok && (n == 10 || ((body = malloc(n - 10)) && read_full(fd, body, n - 10, cf.t8) == 0));
				pthread_mutex_lock(&mx);
				if (fd == conn) {
					if (!ok) { free(body); drop_conn(); t5_due = now + cf.t5; }
					else { on_message(h, body, (int)n - 10, &t6_due); if (conn < 0) t5_due = now + cf.t5; }
				} else free(body);
			}
			pthread_mutex_unlock(&mx);
		}
	}
	return NULL;
}

/* ---------------------------------------------------------------- driver API */
EXPORT void D_CyvaDor3(void) {}
EXPORT void D_set_fpt_flag(int flag) { fpt_flag = flag; }

/* flag 1 closes the connection socket under the driver (recovery test) */
EXPORT void D_SetDshdr2Test(int flag)
{
	pthread_mutex_lock(&mx);
	if (flag && conn >= 0) shutdown(conn, SHUT_RDWR);
	pthread_mutex_unlock(&mx);
}

EXPORT int D_StopDevice(int dvno)
{
	int i;
	(void)dvno;
	pthread_mutex_lock(&mx);
	if (!dev_open) { pthread_mutex_unlock(&mx); return EI_DEVICE_NOT_OPENED; }
	if (conn >= 0 && selected) send_ctl(9, 0, next_sysb++);
	run = 0;
	pthread_mutex_unlock(&mx);
	pthread_join(io, NULL);
	pthread_mutex_lock(&mx);
	drop_conn();
	for (i = 0; i < MAXTR; i++) free_tr(&tr[i]);
	dev_open = 0;
	pthread_mutex_unlock(&mx);
	return 0;
}

EXPORT int D_StopPort(int ptno)
{
	(void)ptno;
	pthread_mutex_lock(&mx);
	if (lsn >= 0) close(lsn);
	lsn = -1;
	port_open = 0;
	pthread_mutex_unlock(&mx);
	return 0;
}

EXPORT int D_StopDriver(void)
{
	D_StopDevice(cf.dev_no);
	D_StopPort(cf.port_no);
	started = 0;
	return 0;
}

EXPORT int D_StartDriver(const char *def)
{
	char path[1024], line[512], *k, *v, *e;
	FILE *fp;
	int i;
	if (started) D_StopDriver();             /* a new start re-initialises everything */
	if (!def) return EI_ERROR;
	snprintf(path, sizeof path, "%s", def);
	for (k = path; *k; k++) if (*k == '\\') *k = '/';
	if (!(fp = fopen(path, "r"))) return EI_ERROR;
	memset(&cf, 0, sizeof cf);
	strcpy(cf.addr, "127.0.0.1");
	cf.t3 = 45; cf.t5 = 10; cf.t6 = 5; cf.t7 = 10; cf.t8 = 5; cf.active = -1;
	while (fgets(line, sizeof line, fp)) {
		if ((e = strstr(line, "//"))) *e = 0;
		if ((e = strchr(line, '#'))) *e = 0;
		for (k = line; *k == ' ' || *k == '\t'; k++) ;
		if (!*k || *k == '\r' || *k == '\n') continue;
		if (!(v = strchr(k, '='))) goto bad;
		for (e = v; e > k && (e[-1] == ' ' || e[-1] == '\t'); e--) ;
		*e = 0;
		for (v++; *v == ' ' || *v == '\t'; v++) ;
		for (e = v + strlen(v); e > v && strchr(" \t\r\n", e[-1]); e--) ;
		*e = 0;
		if (!strcasecmp(k, "ROLE")) { if (!strcasecmp(v, "HOST")) cf.host = 1; else if (strcasecmp(v, "EQUIPMENT")) goto bad; }
		else if (!strcasecmp(k, "CONNECT")) { if (!strcasecmp(v, "ACTIVE")) cf.active = 1; else if (!strcasecmp(v, "PASSIVE")) cf.active = 0; else goto bad; }
		else if (!strcasecmp(k, "ADDRESS")) { struct in_addr a; if (inet_pton(AF_INET, v, &a) != 1) goto bad; snprintf(cf.addr, sizeof cf.addr, "%s", v); }
		else {
			static const char *nk[] = { "PORT", "SESSION", "PORT_NO", "DEVICE_NO", "T3", "T5", "T6", "T7", "T8", "LINKTEST" };
			int *nv[] = { &cf.port, &cf.session, &cf.port_no, &cf.dev_no, &cf.t3, &cf.t5, &cf.t6, &cf.t7, &cf.t8, &cf.linktest };
			long x = strtol(v, &e, 10);
			for (i = 0; i < 10 && strcasecmp(k, nk[i]); i++) ;
			if (i == 10 || e == v || *e || x < 0 || x > 65535) goto bad;
			*nv[i] = (int)x;
		}
	}
	fclose(fp);
	if (cf.port <= 0) return EI_ERROR;
	if (cf.active < 0) cf.active = cf.host;
	cf.t3 *= 1000; cf.t5 *= 1000; cf.t6 *= 1000; cf.t7 *= 1000; cf.t8 *= 1000; cf.linktest *= 1000;
	pthread_mutex_lock(&mx);
	for (i = 0; i < MAXTR; i++) free_tr(&tr[i]);
	s9n = 0; started = 1;
	pthread_mutex_unlock(&mx);
	return 0;
bad:
	fclose(fp);
	return EI_ERROR;
}

EXPORT int D_StartPort(int ptno)
{
	int one = 1;
	struct sockaddr_in a = { .sin_family = AF_INET };
	if (!started) return EI_DVR_NOT_OPENED;
	if (ptno != cf.port_no) return EI_PORT_UNDEFINED;
	if (port_open) return 0;
	if (!cf.active) {                         /* passive: listen now */
		a.sin_port = htons(cf.port);
		inet_pton(AF_INET, cf.addr, &a.sin_addr);
		if ((lsn = socket(AF_INET, SOCK_STREAM, 0)) < 0) return EI_ERROR;
		setsockopt(lsn, SOL_SOCKET, SO_REUSEADDR, &one, sizeof one);
		if (bind(lsn, (struct sockaddr *)&a, sizeof a) < 0 || listen(lsn, 1) < 0) { close(lsn); lsn = -1; return EI_ERROR; }
	}
	port_open = 1;
	return 0;
}

EXPORT int D_StartDevice(int dvno)
{
	if (!port_open) return EI_PORT_NOT_OPENED;
	if (dvno != cf.dev_no) return EI_DEVICE_UNDEFINED;
	if (dev_open) return 0;
	run = 1;
	if (pthread_create(&io, NULL, io_thread, NULL)) return EI_ERROR;
	dev_open = 1;
	return 0;
}

EXPORT int D_CheckReady(int dvno) { return dev_open && dvno == cf.dev_no && conn >= 0 && selected ? 0 : 1; }

EXPORT int D_SendRequest(int dvno, DSHMSG *m, int *trid)
{
	unsigned char h[10];
	TR *t;
	int r = EI_SEND_FAIL;
	pthread_mutex_lock(&mx);
	if (!dev_open || dvno != cf.dev_no || !selected || m->length < 0) goto out;
	if (!(t = new_tr(T_OUT))) { r = EI_TRID_BUSY; goto out; }
	t->stream = m->stream; t->function = m->function; t->wbit = m->wbit ? 1 : 0; t->sysb = next_sysb++;
	put_hdr(h, cf.session, (m->stream & 0x7F) | (t->wbit << 7), m->function, 0, t->sysb);
	if (send_msg(h, m->buffer, m->buffer ? m->length : 0) < 0) { free_tr(t); goto out; }
	*trid = t->trid;
	/* W=0: done once sent. No poll event (3) follows: the engine's MsgSendReq completes it itself and the
	   class_DriverIF in the build hands a trid no request owns to recv_rsp, which fails on it */
	if (t->wbit) { t->waiting = 1; t->sent = now_ms(); t->due = t->sent + cf.t3; }
	else free_tr(t);
	r = 0;
out:
	pthread_mutex_unlock(&mx);
	return r;
}

EXPORT int D_SendResponse(DSHMSG *m, int trid)
{
	unsigned char h[10];
	TR *t;
	int r = EI_TRID_NOT_FOUND;
	pthread_mutex_lock(&mx);
	if ((t = find_tr(trid)) && t->kind == T_IN && t->wbit) {
		put_hdr(h, cf.session, m->stream & 0x7F, m->function, 0, t->sysb);
		r = selected && send_msg(h, m->buffer, m->buffer ? m->length : 0) == 0 ? 0 : EI_SEND_FAIL;
		free_tr(t);
	}
	pthread_mutex_unlock(&mx);
	return r;
}

EXPORT int D_PollDevice(int dvno, DSHMSG *m, int *trid)
{
	TR *t = NULL;
	int i, r = EI_POLL_FALSE;
	long long now = now_ms();
	pthread_mutex_lock(&mx);
	/* a reply waits 20 ms after its request went out: the engine files the trid only after D_SendRequest returns */
	if (dev_open && dvno == cf.dev_no)
		for (i = 0; i < MAXTR; i++)
			if (tr[i].kind != T_FREE && tr[i].event && (!t || tr[i].seq - t->seq > 0x80000000u)
			    && !(tr[i].kind == T_OUT && tr[i].event == EI_POLL_TRUE && now < tr[i].sent + 20)) t = &tr[i];
	if (t) {
		r = t->event;
		t->event = 0;
		*trid = t->trid;
		m->stream = t->stream; m->function = t->function; m->wbit = t->wbit;
		m->length = r == EI_POLL_TRUE ? t->len : 0;
		if (r != EI_POLL_TRUE) free_tr(t);    /* no body: nothing left to hand over */
	}
	pthread_mutex_unlock(&mx);
	return r;
}

EXPORT int D_Receive(int trid, DSHMSG *m)
{
	TR *t;
	int r = EI_TRID_NOT_FOUND;
	pthread_mutex_lock(&mx);
	if ((t = find_tr(trid)) && t->body != NULL) {
		int n = t->len < m->length ? t->len : m->length;
		if (m->buffer && n > 0) memcpy(m->buffer, t->body, n);
		m->stream = t->stream; m->function = t->function; m->wbit = t->wbit; m->length = n;
		free(t->body); t->body = NULL;
		if (!(t->kind == T_IN && t->wbit)) free_tr(t);   /* only a primary awaiting our reply stays */
		r = 0;
	} else if (t && t->len == 0) {
		m->stream = t->stream; m->function = t->function; m->wbit = t->wbit; m->length = 0;
		if (!(t->kind == T_IN && t->wbit)) free_tr(t);
		r = 0;
	}
	pthread_mutex_unlock(&mx);
	return r;
}

EXPORT int D_FreeTrid(int trid)
{
	TR *t;
	int r = EI_TRID_NOT_FOUND;
	pthread_mutex_lock(&mx);
	if ((t = find_tr(trid))) { free_tr(t); r = 0; }
	pthread_mutex_unlock(&mx);
	return r;
}

/* item 1: free transaction ids */
EXPORT int D_GetDebugInfo(int item, int *value)
{
	int i, n = 0;
	if (item != 1 || !value) return EI_ERROR;
	pthread_mutex_lock(&mx);
	for (i = 0; i < MAXTR; i++) n += tr[i].kind == T_FREE;
	pthread_mutex_unlock(&mx);
	*value = n;
	return 0;
}
