/* Stand-in for HandWrite.dll, the vendor's handwriting-recognition library, which can't be had
   here: this is not that library. Own code, written from the calls of the three sample programs:
   it reads the dictionary HandWrite.dic and matches the strokes it is given against it. */
#include <math.h>
#include <stdio.h>
#include <stdlib.h>
#include <string.h>

#define DIC_NAME "HandWrite.dic"
#define GRID 10.0     /* a character is scaled so that its longer side spans the grid */
#define SAMPLES 16    /* points each stroke is resampled to */
#define MAX_CAND 10
#define MAX_POINTS 256 /* points on one dictionary line */

typedef struct { short PSTATUS, X, Y; } COORDINATE;
typedef struct { double x, y; } POINT2;
typedef struct { int code, strokes; POINT2 *pts; } PATTERN; /* pts: strokes * SAMPLES points */

static PATTERN *dic;
static int dic_count, opened;
static int cand_code[MAX_CAND];
static double cand_prob[MAX_CAND];
static int cand_count;

static double dist(POINT2 a, POINT2 b) { return hypot(a.x - b.x, a.y - b.y); }

/* Resamples the n points of one stroke to SAMPLES points spaced evenly along its length. */
static void resample(const POINT2 *p, int n, POINT2 *out)
{
    double total = 0, walked = 0, t, seg, f;
    int i, k;
    for (i = 1; i < n; i++) total += dist(p[i - 1], p[i]);
    for (i = 0, k = 0; k < SAMPLES; k++) {
        t = total * k / (SAMPLES - 1);
        while (i < n - 2 && walked + dist(p[i], p[i + 1]) < t) walked += dist(p[i], p[i + 1]), i++;
        seg = n > 1 ? dist(p[i], p[i + 1]) : 0;
        f = seg > 0 ? (t - walked) / seg : 0;
        if (f > 1) f = 1;
        out[k].x = n > 1 ? p[i].x + (p[i + 1].x - p[i].x) * f : p[0].x;
        out[k].y = n > 1 ? p[i].y + (p[i + 1].y - p[i].y) * f : p[0].y;
    }
}

/* Centres the n points on their bounding box, scales them keeping the aspect ratio, and
   resamples each stroke; start[s] is the first point of stroke s, start[strokes] is n. */
static void make_pattern(PATTERN *pat, POINT2 *p, const int *start, int strokes, int n)
{
    double minx = p[0].x, maxx = p[0].x, miny = p[0].y, maxy = p[0].y, size;
    int i;
    for (i = 1; i < n; i++) {
        minx = fmin(minx, p[i].x); maxx = fmax(maxx, p[i].x);
        miny = fmin(miny, p[i].y); maxy = fmax(maxy, p[i].y);
    }
    size = fmax(maxx - minx, maxy - miny);
    if (size == 0) size = 1;
    for (i = 0; i < n; i++) {
        p[i].x = (p[i].x - (minx + maxx) / 2) * GRID / size;
        p[i].y = (p[i].y - (miny + maxy) / 2) * GRID / size;
    }
    pat->strokes = strokes;
    pat->pts = malloc(sizeof(POINT2) * SAMPLES * strokes);
    for (i = 0; i < strokes; i++)
        resample(p + start[i], start[i + 1] - start[i], pat->pts + i * SAMPLES);
}

int HandWrite_Library_Close(void)
{
    int i;
    for (i = 0; i < dic_count; i++) free(dic[i].pts);
    free(dic);
    dic = NULL;
    dic_count = cand_count = opened = 0;
    return 0;
}

/* path: the folder holding the dictionary; a trailing "\" or "/" is a separator.
   Returns 1 when the dictionary is loaded, -1 when it can't be read. */
int HandWrite_Library_Open(const char *path)
{
    size_t len = strlen(path);
    char *name = malloc(len + sizeof(DIC_NAME) + 1), line[4096], *tok;
    POINT2 p[MAX_POINTS];
    int start[MAX_POINTS + 1], n, strokes;
    FILE *f;

    HandWrite_Library_Close();
    memcpy(name, path, len);
    if (len > 0 && (path[len - 1] == '\\' || path[len - 1] == '/')) len--;
    strcpy(name + len, "/" DIC_NAME);
    f = fopen(name, "r");
    free(name);
    if (f == NULL) return -1;
    while (fgets(line, sizeof line, f)) {
        if ((tok = strchr(line, '#')) != NULL) *tok = '\0';
        if ((tok = strtok(line, " \t\r\n")) == NULL) continue;
        dic = realloc(dic, sizeof(PATTERN) * (dic_count + 1));
        dic[dic_count].code = (int)strtol(tok, NULL, 16);
        n = 0, strokes = 1, start[0] = 0;
        while ((tok = strtok(NULL, " \t\r\n")) != NULL && n < MAX_POINTS) {
            if (strcmp(tok, "/") == 0) start[strokes++] = n;
            else if (sscanf(tok, "%lf,%lf", &p[n].x, &p[n].y) == 2) n++;
        }
        start[strokes] = n;
        make_pattern(&dic[dic_count++], p, start, strokes, n);
    }
    fclose(f);
    opened = 1;
    return 1;
}

/* Recognises the tot points of pts (PSTATUS 1 starts a stroke) against the dictionary entries
   of the same stroke count. Returns the number of candidates kept, best first. */
int HandWrite_Pattern_Recognition1(int tot, const COORDINATE *pts)
{
    POINT2 *p;
    int *start, strokes = 0, i, j, k;
    PATTERN in;
    double d;

    if (!opened) return -1;
    if (tot < 1) return -2;
    p = malloc(sizeof(POINT2) * tot);
    start = malloc(sizeof(int) * (tot + 1));
    for (i = 0; i < tot; i++) {
        if (i == 0 || pts[i].PSTATUS == 1) start[strokes++] = i;
        p[i].x = pts[i].X;
        p[i].y = pts[i].Y;
    }
    start[strokes] = tot;
    make_pattern(&in, p, start, strokes, tot);
    cand_count = 0;
    for (i = 0; i < dic_count; i++) {
        if (dic[i].strokes != strokes) continue;
        for (d = 0, k = 0; k < strokes * SAMPLES; k++) d += dist(in.pts[k], dic[i].pts[k]);
        d /= strokes * SAMPLES;
        for (j = cand_count < MAX_CAND ? cand_count++ : MAX_CAND; j > 0 && cand_prob[j - 1] > d; j--) {
            if (j < MAX_CAND) cand_code[j] = cand_code[j - 1], cand_prob[j] = cand_prob[j - 1];
        }
        if (j < MAX_CAND) cand_code[j] = dic[i].code, cand_prob[j] = d;
    }
    free(in.pts);
    free(start);
    free(p);
    return cand_count;
}

/* Candidate num (from 0) of the last recognition: its Shift_JIS code and mismatch measure. */
int HandWrite_Pattern_Recognition2(int num, int *kcd, double *prob)
{
    if (num < 0 || num >= cand_count) return -1;
    *kcd = cand_code[num];
    *prob = cand_prob[num];
    return 0;
}
