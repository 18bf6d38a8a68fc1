/*
 * NMatcher.c - stand-in for the native matching library NMatcher.dll that the matchers and match
 * details of 006_NeurotecBiometrics wrap: the engines Nfm (NFMatcher, VFMatcher), Nlm (NLMatcher,
 * VLMatcher), Nem (NEMatcher), Nfsm (NfsMatcher), Nlsm (NlsMatcher), Nesm (NesMatcher) and NM
 * (NMatcher); built into libNMatcher.so, which Mono loads for DllImport("NMatcher.dll"), linked with
 * the template stand-in libNTemplate.so, whose format (NTemplate.h) it reads. Plain C written from
 * the callers; scores are computed from the two templates:
 *  - Nfm, Nlm, Nem compare one finger, face or iris record (a record, or a template's first record);
 *    Nfsm, Nlsm, Nesm compare templates of records, each record of the first with the best of the
 *    second (fingers and irises of the same position, or of an unknown one); NM compares the parts
 *    of two multi-part templates ("NT") with its Nfsm, Nlsm and Nesm and adds their scores;
 *  - fingers: the minutiae of the first record are turned (within the maximal rotation) and moved
 *    (by the translation most pairs of like direction vote for) onto the second's; the score is
 *    100 m^2 / (n1 n2) for m mated minutiae of n1 and n2;
 *  - faces and irises: the similarity of the records' feature bytes (NtFeatureSimilarity: 100 (2r - 1)
 *    for their correlation r); records without features compare their quality (and an iris its
 *    position and size);
 *  - a score below the engine's matching threshold is 0; Nfsm also asks for a least number of
 *    fingers that reach a score, and NM's select-by-face fusion for a face score;
 *  - match details are blocks laid out as the *MatchDetails classes read them, made for the first
 *    template (or the identification's probe) and refilled by each IdentifyNext; they serialize
 *    to this stand-in's own format: "MD", kind, version 1, u32 size, then the fields in order (in
 *    the machine's byte order).
 * Parameters of a zero handle are the library-wide ones, which new matchers start from.
 */
#include <stdlib.h>
#include <string.h>
#include "NTemplate.h"

enum { NFM, NLM, NEM, NFSM, NLSM, NESM, NM, KIND_COUNT };
enum { FINGERS, FACES, IRISES };
#define MODALITY(kind) ((kind) % 3)
#define MAX_PARAMS 4
#define INT_MAX_SCORE 1e9

/* Parameter 0 of every engine is its matching threshold. */
static const NParamDef Defs[KIND_COUNT][MAX_PARAMS] =
{
	{ { 200, N_TYPE_INT32, 0, INT_MAX_SCORE, 30 }, { 201, N_TYPE_BYTE, 0, 128, 32 }, { 220, N_TYPE_INT32, 0, 256, 128 }, { 1000, N_TYPE_UINT32, 0, 4294967295.0, 0 } },
	{ { 10000, N_TYPE_DOUBLE, 0, 100, 60 }, { 10001, N_TYPE_INT32, 0, 2, 0 } },
	{ { 10000, N_TYPE_INT32, 0, 100, 50 }, { 10001, N_TYPE_INT32, 0, 3, 0 } },
	{ { 100, N_TYPE_INT32, 0, INT_MAX_SCORE, 30 }, { 201, N_TYPE_INT32, 0, 255, 1 }, { 202, N_TYPE_INT32, 0, 100, 30 } },
	{ { 100, N_TYPE_DOUBLE, 0, 100, 60 } },
	{ { 100, N_TYPE_INT32, 0, INT_MAX_SCORE, 50 } },
	{ { 100, N_TYPE_INT32, 0, INT_MAX_SCORE, 30 }, { 200, N_TYPE_INT32, 0, 1, 0 }, { 210, N_TYPE_DOUBLE, 0, 100, 60 } }
};
static const int DefCounts[KIND_COUNT] = { 4, 2, 2, 3, 1, 1, 3 };
enum { NFM_MAXIMAL_ROTATION = 1, NFSM_MIN_MATCHED_FINGER_COUNT = 1, NFSM_MIN_MATCHED_FINGER_COUNT_THRESHOLD = 2,
	NM_FUSION_TYPE = 1, NM_FACES_MATCHING_THRESHOLD = 2 };

/* A matcher: its parameters, the engines it uses (Nfsm, Nlsm, Nesm: their record engine; NM: its
   Nfsm, Nlsm and Nesm, parts 10, 20 and 30), and the identification under way. */
#define ENGINE_MAGIC 0x4D4D534Eu
typedef struct Engine
{
	uint32_t magic;
	int kind;
	double params[MAX_PARAMS];
	struct Engine *subs[3];
	uint8_t *probe;
	size_t probeSize;
	void *details;
} Engine;

static Engine *Library[KIND_COUNT];

static void FreeEngine(Engine *e)
{
	int i;
	if (!e) return;
	for (i = 0; i < 3; i++) FreeEngine(e->subs[i]);
	free(e->probe);
	e->magic = 0;
	free(e);
}

static Engine *NewEngine(int kind)
{
	Engine *e = calloc(1, sizeof(Engine));
	int i;
	if (!e) return NULL;
	e->magic = ENGINE_MAGIC;
	e->kind = kind;
	for (i = 0; i < DefCounts[kind]; i++) e->params[i] = Defs[kind][i].Default;
	for (i = 0; i < (kind == NM ? 3 : kind >= NFSM ? 1 : 0); i++)
		if (!(e->subs[i] = NewEngine(kind == NM ? NFSM + i : kind - 3)))
		{
			FreeEngine(e);
			return NULL;
		}
	return e;
}

static void CopyParams(Engine *dst, const Engine *src)
{
	int i;
	memcpy(dst->params, src->params, sizeof dst->params);
	for (i = 0; i < 3; i++) if (dst->subs[i]) CopyParams(dst->subs[i], src->subs[i]);
}

/* The matcher of a handle, or the library-wide one for a zero handle; NULL for a handle of another kind. */
static Engine *Resolve(int kind, Engine *h)
{
	if (h) return h->magic == ENGINE_MAGIC && h->kind == kind ? h : NULL;
	if (!Library[kind]) Library[kind] = NewEngine(kind);
	return Library[kind];
}

#define CHECK_ENGINE(h, expectedKind) \
	if (!(h)) return N_E_ARGUMENT_NULL; \
	if ((h)->magic != ENGINE_MAGIC || (h)->kind != (expectedKind)) return N_E_ARGUMENT;

/* A parameter: part 0 is the matcher's own; part 1 of Nfsm, Nlsm, Nesm is their record engine's;
   part 10 + p, 20 + p, 30 + p of NM is part p of its Nfsm, Nlsm, Nesm. */
static int FindParam(Engine *e, unsigned part, uint32_t id, Engine **pOwner)
{
	if (part && e->kind >= NFSM && e->kind <= NESM) return part == 1 ? FindParam(e->subs[0], 0, id, pOwner) : -1;
	if (part && e->kind == NM) return part / 10 >= 1 && part / 10 <= 3 ? FindParam(e->subs[part / 10 - 1], part % 10, id, pOwner) : -1;
	if (part) return -1;
	*pOwner = e;
	return NParamFind(Defs[e->kind], DefCounts[e->kind], id);
}

static int GetParameter(int kind, Engine *h, unsigned part, uint32_t id, void *pValue)
{
	Engine *e = Resolve(kind, h), *owner;
	int i;
	if (!e) return h ? N_E_ARGUMENT : N_E_OUT_OF_MEMORY;
	if ((i = FindParam(e, part, id, &owner)) < 0) return N_E_ARGUMENT;
	return NParamGet(&Defs[owner->kind][i], owner->params[i], pValue);
}

static int SetParameter(int kind, Engine *h, unsigned part, uint32_t id, const void *pValue)
{
	Engine *e = Resolve(kind, h), *owner;
	int i;
	if (!e) return h ? N_E_ARGUMENT : N_E_OUT_OF_MEMORY;
	if ((i = FindParam(e, part, id, &owner)) < 0) return N_E_ARGUMENT;
	return NParamSet(&Defs[owner->kind][i], pValue, &owner->params[i]);
}

/* ---- templates ---- */

typedef struct { const uint8_t *p; size_t n; } Rec;
typedef struct { int count; Rec recs[NT_MAX_RECORD_COUNT]; } Records;
typedef struct { int present[3]; Records parts[3]; } Parsed;

static const uint16_t RecordTags[3] = { NT_TAG('F', 'R'), NT_TAG('L', 'R'), NT_TAG('E', 'R') };
static int (*const RecordChecks[3])(const void *, size_t) = { NFRecordCheck, NLRecordCheck, NERecordCheck };
static int (*const TemplateUnpacks[3])(const void *, size_t, uint8_t *, uint8_t *, uint32_t *, uint8_t *, int *, const void **, size_t *) =
	{ NFTemplateUnpack, NLTemplateUnpack, NETemplateUnpack };

/* The records of a record or of a template of one modality. */
static int ReadRecords(int m, const uint8_t *p, size_t n, Records *l)
{
	const void *records[NT_MAX_RECORD_COUNT];
	size_t sizes[NT_MAX_RECORD_COUNT];
	uint8_t major, minor, headerSize;
	uint32_t size;
	int i, r;
	if (!p) return N_E_ARGUMENT_NULL;
	if (n >= 2 && NtGetU16(p) == RecordTags[m])
	{
		if ((r = RecordChecks[m](p, n)) < 0) return r;
		l->count = 1;
		l->recs[0].p = p;
		l->recs[0].n = NtGetU16(p + 4);
		return N_OK;
	}
	if ((r = TemplateUnpacks[m](p, n, &major, &minor, &size, &headerSize, &l->count, records, sizes)) < 0) return r;
	for (i = 0; i < l->count; i++)
	{
		l->recs[i].p = records[i];
		l->recs[i].n = sizes[i];
	}
	return N_OK;
}

static int Parse(int kind, const void *buffer, size_t size, Parsed *t)
{
	const void *parts[3];
	size_t sizes[3];
	uint8_t major, minor, headerSize;
	uint32_t total;
	int m, r;
	memset(t->present, 0, sizeof t->present);
	if (kind != NM)
	{
		t->present[MODALITY(kind)] = 1;
		return ReadRecords(MODALITY(kind), buffer, size, &t->parts[MODALITY(kind)]);
	}
	if (!buffer) return N_E_ARGUMENT_NULL;
	if ((r = NTemplateUnpack(buffer, size, &major, &minor, &total, &headerSize, &parts[0], &sizes[0], &parts[1], &sizes[1], &parts[2], &sizes[2])) < 0)
		return r;
	for (m = 0; m < 3; m++)
		if ((t->present[m] = parts[m] && sizes[m]) && (r = ReadRecords(m, parts[m], sizes[m], &t->parts[m])) < 0) return r;
	return N_OK;
}

/* ---- match details ---- */

typedef struct { int32_t Index1, Index2; } IndexPair;
typedef struct
{
	int32_t Score, Reserved, CenterX, CenterY;
	uint8_t Rotation;
	int32_t TranslationX, TranslationY, MatedMinutiaCount;
	IndexPair *MatedMinutiae;
} NfmDetails;
typedef struct { int32_t Score; } NemDetails;
typedef struct { int32_t Score, MatchedIndex; void *Details; } ItemDetails;
typedef struct { int32_t Score, Count; ItemDetails *Items; } ItemsDetails; /* Nfsm (fingers), Nesm (irises) */
typedef struct { double Score; int32_t MatchedIndex; } FaceDetails;
typedef struct { double Score; int32_t MatchedIndex, FaceCount; FaceDetails *Faces; } NlsmDetails;
typedef struct { int32_t Score; ItemsDetails *Fingers; NlsmDetails *Faces; } NMDetails;

/* Every block has a hidden header before it with its kind, so that any of the *MatchDetailsFree and
   *Serialize calls handles any block. */
#define DETAILS_MAGIC 0x4C54444Du
typedef struct { uint32_t magic; int32_t kind, reserved[2]; } Hidden;

static void *NewBlock(int kind, size_t size)
{
	Hidden *h = calloc(1, sizeof(Hidden) + size);
	if (!h) return NULL;
	h->magic = DETAILS_MAGIC;
	h->kind = kind;
	return h + 1;
}

static const Hidden *HiddenOf(const void *b)
{
	const Hidden *h = b ? (const Hidden *)b - 1 : NULL;
	return h && h->magic == DETAILS_MAGIC ? h : NULL;
}

static void FreeBlock(void *b)
{
	Hidden *h = (Hidden *)HiddenOf(b);
	int i;
	if (!h) return;
	if (h->kind == NFM) free(((NfmDetails *)b)->MatedMinutiae);
	if (h->kind == NFSM || h->kind == NESM)
	{
		ItemsDetails *d = b;
		for (i = 0; d->Items && i < d->Count; i++) FreeBlock(d->Items[i].Details);
		free(d->Items);
	}
	if (h->kind == NLSM) free(((NlsmDetails *)b)->Faces);
	if (h->kind == NM)
	{
		FreeBlock(((NMDetails *)b)->Fingers);
		FreeBlock(((NMDetails *)b)->Faces);
	}
	h->magic = 0;
	free(h);
}

/* Scores 0 and indexes -1 (no mated minutiae: -1), all through. */
static void ResetBlock(void *b)
{
	const Hidden *h = HiddenOf(b);
	int i;
	if (!h) return;
	if (h->kind == NFM)
	{
		NfmDetails *d = b;
		IndexPair *pairs = d->MatedMinutiae;
		memset(d, 0, sizeof *d);
		d->MatedMinutiaCount = -1;
		d->MatedMinutiae = pairs;
	}
	if (h->kind == NEM) ((NemDetails *)b)->Score = 0;
	if (h->kind == NFSM || h->kind == NESM)
	{
		ItemsDetails *d = b;
		d->Score = 0;
		for (i = 0; i < d->Count; i++)
		{
			d->Items[i].Score = 0;
			d->Items[i].MatchedIndex = -1;
			ResetBlock(d->Items[i].Details);
		}
	}
	if (h->kind == NLSM)
	{
		NlsmDetails *d = b;
		d->Score = 0;
		d->MatchedIndex = -1;
		for (i = 0; i < d->FaceCount; i++)
		{
			d->Faces[i].Score = 0;
			d->Faces[i].MatchedIndex = -1;
		}
	}
	if (h->kind == NM)
	{
		((NMDetails *)b)->Score = 0;
		ResetBlock(((NMDetails *)b)->Fingers);
		ResetBlock(((NMDetails *)b)->Faces);
	}
}

static NfmDetails *NewNfm(int capacity)
{
	NfmDetails *d = NewBlock(NFM, sizeof(NfmDetails));
	if (d && !(d->MatedMinutiae = calloc(capacity ? capacity : 1, sizeof(IndexPair))))
	{
		FreeBlock(d);
		return NULL;
	}
	return d;
}

static void *NewList(int kind, int count)
{
	void *b = NewBlock(kind, kind == NLSM ? sizeof(NlsmDetails) : sizeof(ItemsDetails));
	void *items = calloc(count ? count : 1, kind == NLSM ? sizeof(FaceDetails) : sizeof(ItemDetails));
	if (!b || !items)
	{
		free(items);
		FreeBlock(b);
		return NULL;
	}
	if (kind == NLSM)
	{
		((NlsmDetails *)b)->FaceCount = count;
		((NlsmDetails *)b)->Faces = items;
	}
	else
	{
		((ItemsDetails *)b)->Count = count;
		((ItemsDetails *)b)->Items = items;
	}
	return b;
}

/* Details of a kind shaped for the records of the first template. */
static void *NewDetails(int kind, const Parsed *t)
{
	const Records *l = &t->parts[MODALITY(kind)];
	void *b = NULL;
	int i;
	if (kind == NFM) b = NewNfm(l->count ? l->recs[0].p[26] : 0);
	if (kind == NEM) b = NewBlock(NEM, sizeof(NemDetails));
	if (kind == NLSM) b = NewList(NLSM, l->count);
	if ((kind == NFSM || kind == NESM) && (b = NewList(kind, l->count)))
		for (i = 0; i < l->count; i++)
			if (!(((ItemsDetails *)b)->Items[i].Details = kind == NFSM ? (void *)NewNfm(l->recs[i].p[26]) : NewBlock(NEM, sizeof(NemDetails))))
			{
				FreeBlock(b);
				return NULL;
			}
	if (kind == NM && (b = NewBlock(NM, sizeof(NMDetails))))
		if ((t->present[FINGERS] && !(((NMDetails *)b)->Fingers = NewDetails(NFSM, t))) || (t->present[FACES] && !(((NMDetails *)b)->Faces = NewDetails(NLSM, t))))
		{
			FreeBlock(b);
			return NULL;
		}
	ResetBlock(b);
	return b;
}

/* ---- scores ---- */

/* The engine's score: rounded for the engines with int scores, 0 below the matching threshold. */
static double Threshold(const Engine *e, double score)
{
	if (e->kind != NLM && e->kind != NLSM) score = floor(score + .5);
	return score < e->params[0] ? 0 : score;
}

typedef struct { double x, y; int direction; } Minutia;

static int ReadMinutiae(const Rec *r, Minutia *m)
{
	int n = r->p[26], i;
	const uint8_t *q = r->p + NT_FRECORD_ITEMS_OFFSET;
	for (i = 0; i < n; i++, q += 9)
	{
		m[i].x = NtGetU16(q);
		m[i].y = NtGetU16(q + 2);
		m[i].direction = q[5];
	}
	return n;
}

static int DirectionDifference(int a, int b)
{
	int d = (a - b) & 255;
	return d > 128 ? 256 - d : d;
}

static void Turn(const Minutia *a, int rotation, Minutia *t)
{
	double c = cos(rotation * M_PI / 128), s = sin(rotation * M_PI / 128);
	t->x = a->x * c - a->y * s;
	t->y = a->x * s + a->y * c;
	t->direction = (a->direction + rotation) & 255;
}

/* Mates each minutia of a (turned, then moved by tx, ty) with the nearest free one of b within 12
   pixels and 24 direction units; returns the number of pairs. */
static int Mate(const Minutia *a, int na, const Minutia *b, int nb, int rotation, double tx, double ty, IndexPair *pairs)
{
	uint8_t used[NT_MAX_RECORD_COUNT] = { 0 };
	int i, j, m = 0;
	for (i = 0; i < na; i++)
	{
		Minutia t;
		int best = -1;
		double bestDistance = 12 * 12 + 1;
		Turn(&a[i], rotation, &t);
		for (j = 0; j < nb; j++)
		{
			double dx = t.x + tx - b[j].x, dy = t.y + ty - b[j].y;
			if (!used[j] && DirectionDifference(t.direction, b[j].direction) <= 24 && dx * dx + dy * dy < bestDistance)
			{
				bestDistance = dx * dx + dy * dy;
				best = j;
			}
		}
		if (best < 0) continue;
		used[best] = 1;
		if (pairs)
		{
			pairs[m].Index1 = i;
			pairs[m].Index2 = best;
		}
		m++;
	}
	return m;
}

static int CompareVotes(const void *a, const void *b)
{
	int32_t x = *(const int32_t *)a, y = *(const int32_t *)b;
	return x < y ? -1 : x > y;
}

static int Bin(double d)
{
	int k = (int)floor(d / 8 + .5);
	return k < -4096 ? -4096 : k > 4095 ? 4095 : k;
}

static int FingerScore(const Engine *e, const Rec *ra, const Rec *rb, NfmDetails *d, double *pScore)
{
	Minutia a[NT_MAX_RECORD_COUNT], b[NT_MAX_RECORD_COUNT], t;
	int na = ReadMinutiae(ra, a), nb = ReadMinutiae(rb, b), maxRotation = (int)e->params[NFM_MAXIMAL_ROTATION];
	int rotation, bestRotation = 0, best = 0, count, i, j, run, bestRun;
	double bestTx = 0, bestTy = 0, cx = 0, cy = 0;
	int32_t *votes = malloc((na * nb + 1) * sizeof(int32_t)), key = 0;
	if (!votes) return N_E_OUT_OF_MEMORY;
	for (rotation = -maxRotation; rotation <= maxRotation && na && nb; rotation += 2)
	{
		for (i = count = 0; i < na; i++)
		{
			Turn(&a[i], rotation, &t);
			for (j = 0; j < nb; j++)
				if (DirectionDifference(t.direction, b[j].direction) <= 24)
					votes[count++] = (Bin(b[j].x - t.x) + 4096) << 13 | (Bin(b[j].y - t.y) + 4096);
		}
		if (!count) continue;
		qsort(votes, count, sizeof(int32_t), CompareVotes);
		for (i = run = bestRun = 0; i < count; i++)
		{
			run = i && votes[i] == votes[i - 1] ? run + 1 : 1;
			if (run > bestRun)
			{
				bestRun = run;
				key = votes[i];
			}
		}
		i = Mate(a, na, b, nb, rotation, 8.0 * ((key >> 13) - 4096), 8.0 * ((key & 8191) - 4096), NULL);
		if (i > best)
		{
			best = i;
			bestRotation = rotation;
			bestTx = 8.0 * ((key >> 13) - 4096);
			bestTy = 8.0 * ((key & 8191) - 4096);
		}
	}
	free(votes);
	*pScore = Threshold(e, na && nb ? 100.0 * best * best / ((double)na * nb) : 0);
	if (!d) return N_OK;
	d->Score = (int32_t)*pScore;
	d->Rotation = (uint8_t)bestRotation;
	d->TranslationX = (int32_t)bestTx;
	d->TranslationY = (int32_t)bestTy;
	d->MatedMinutiaCount = Mate(a, na, b, nb, bestRotation, bestTx, bestTy, d->MatedMinutiae);
	for (i = 0; i < d->MatedMinutiaCount; i++)
	{
		cx += a[d->MatedMinutiae[i].Index1].x;
		cy += a[d->MatedMinutiae[i].Index1].y;
	}
	d->CenterX = d->MatedMinutiaCount ? (int32_t)(cx / d->MatedMinutiaCount + .5) : 0;
	d->CenterY = d->MatedMinutiaCount ? (int32_t)(cy / d->MatedMinutiaCount + .5) : 0;
	return N_OK;
}

/* Faces and irises: the features, or without them the other fields of the record. */
static double FeatureScore(int m, const Rec *a, const Rec *b)
{
	size_t offset = m == FACES ? NT_LRECORD_FEATURES_OFFSET : NT_ERECORD_FEATURES_OFFSET, na = a->n - offset, nb = b->n - offset;
	double score;
	if (na || nb) return na && nb ? NtFeatureSimilarity(a->p + offset, na, b->p + offset, nb) : 0;
	if (m == FACES) score = 100 - 3 * fabs((double)a->p[8] - b->p[8]);
	else if (a->p[12] != b->p[12]) score = 0;
	else score = 100 - 3 * fabs((double)a->p[13] - b->p[13]) - fabs((double)NtGetU16(a->p + 8) - NtGetU16(b->p + 8))
		- fabs((double)NtGetU16(a->p + 10) - NtGetU16(b->p + 10));
	return score > 0 ? score : 0;
}

/* A record engine (Nfm, Nlm, Nem) on two records. */
static int RecordScore(const Engine *e, const Rec *a, const Rec *b, void *details, double *pScore)
{
	if (e->kind == NFM) return FingerScore(e, a, b, details, pScore);
	*pScore = Threshold(e, FeatureScore(MODALITY(e->kind), a, b));
	if (details) ((NemDetails *)details)->Score = (int32_t)*pScore;
	return N_OK;
}

static int Compatible(int m, const Rec *a, const Rec *b)
{
	int offset = m == FINGERS ? 16 : 12;
	return m == FACES || !a->p[offset] || !b->p[offset] || a->p[offset] == b->p[offset];
}

/* A template engine (Nfsm, Nlsm, Nesm): each record of a with the best of b. Fingers and irises add
   up their scores, faces take the best. */
static int TemplateScore(const Engine *e, const Records *a, const Records *b, void *details, double *pScore)
{
	const Engine *sub = e->subs[0];
	int m = MODALITY(e->kind), i, j, bestJ, matched = 0, topIndex = -1, r;
	double total = 0, best, s;
	for (i = 0; i < a->count; i++)
	{
		for (j = 0, best = 0, bestJ = -1; j < b->count; j++)
		{
			if (!Compatible(m, &a->recs[i], &b->recs[j])) continue;
			if ((r = RecordScore(sub, &a->recs[i], &b->recs[j], NULL, &s)) < 0) return r;
			if (bestJ < 0 || s > best)
			{
				best = s;
				bestJ = j;
			}
		}
		if (m == FACES)
		{
			if (details)
			{
				((NlsmDetails *)details)->Faces[i].Score = best;
				((NlsmDetails *)details)->Faces[i].MatchedIndex = bestJ;
			}
			if (topIndex < 0 || best > total)
			{
				total = best;
				topIndex = bestJ;
			}
			continue;
		}
		if (details)
		{
			ItemDetails *item = &((ItemsDetails *)details)->Items[i];
			item->Score = (int32_t)best;
			item->MatchedIndex = bestJ;
			if (bestJ >= 0 && (r = RecordScore(sub, &a->recs[i], &b->recs[bestJ], item->Details, &s)) < 0) return r;
		}
		total += best;
		if (best >= e->params[NFSM_MIN_MATCHED_FINGER_COUNT_THRESHOLD]) matched++;
	}
	if (m == FINGERS && matched < e->params[NFSM_MIN_MATCHED_FINGER_COUNT]) total = 0;
	*pScore = Threshold(e, total);
	if (details && m == FACES)
	{
		((NlsmDetails *)details)->Score = *pScore;
		((NlsmDetails *)details)->MatchedIndex = topIndex;
	}
	else if (details) ((ItemsDetails *)details)->Score = (int32_t)*pScore;
	return N_OK;
}

/* NM: the parts both templates have, added; with select-by-face fusion (1) a face score below the
   faces matching threshold makes 0. */
static int MultiScore(const Engine *e, const Parsed *a, const Parsed *b, NMDetails *d, double *pScore)
{
	double total = 0, s[3] = { 0 };
	int m, r;
	for (m = 0; m < 3; m++)
	{
		if (!a->present[m] || !b->present[m]) continue;
		if ((r = TemplateScore(e->subs[m], &a->parts[m], &b->parts[m], !d ? NULL : m == FINGERS ? (void *)d->Fingers : m == FACES ? (void *)d->Faces : NULL, &s[m])) < 0)
			return r;
		total += s[m];
	}
	if (e->params[NM_FUSION_TYPE] == 1 && a->present[FACES] && b->present[FACES] && s[FACES] < e->params[NM_FACES_MATCHING_THRESHOLD]) total = 0;
	*pScore = Threshold(e, total);
	if (d) d->Score = (int32_t)*pScore;
	return N_OK;
}

static int Compare(const Engine *e, const Parsed *a, const Parsed *b, void *details, double *pScore)
{
	int m = MODALITY(e->kind);
	ResetBlock(details);
	*pScore = 0;
	if (e->kind == NM) return MultiScore(e, a, b, details, pScore);
	if (e->kind >= NFSM) return TemplateScore(e, &a->parts[m], &b->parts[m], details, pScore);
	return a->parts[m].count && b->parts[m].count ? RecordScore(e, &a->parts[m].recs[0], &b->parts[m].recs[0], details, pScore) : N_OK;
}

/* ---- verification and identification ---- */

static int Verify(int kind, Engine *h, const void *t1, size_t s1, const void *t2, size_t s2, void **ppDetails, double *pScore)
{
	Parsed a, b;
	void *d = NULL;
	double score;
	int r;
	CHECK_ENGINE(h, kind);
	if (!pScore) return N_E_ARGUMENT_NULL;
	if ((r = Parse(kind, t1, s1, &a)) < 0 || (r = Parse(kind, t2, s2, &b)) < 0) return r;
	if (ppDetails && !(d = NewDetails(kind, &a))) return N_E_OUT_OF_MEMORY;
	if ((r = Compare(h, &a, &b, d, &score)) < 0)
	{
		FreeBlock(d);
		return r;
	}
	if (ppDetails) *ppDetails = d;
	*pScore = score;
	return N_OK;
}

static void EndIdentification(Engine *h)
{
	free(h->probe);
	h->probe = NULL;
	h->details = NULL;
}

/* The probe is copied; the details made here are the only ones IdentifyNext takes. */
static int IdentifyStart(int kind, Engine *h, const void *t, size_t s, void **ppDetails)
{
	Parsed a;
	int r;
	CHECK_ENGINE(h, kind);
	if ((r = Parse(kind, t, s, &a)) < 0) return r;
	EndIdentification(h);
	if (!(h->probe = malloc(s ? s : 1))) return N_E_OUT_OF_MEMORY;
	memcpy(h->probe, t, s);
	h->probeSize = s;
	if (ppDetails && !(*ppDetails = h->details = NewDetails(kind, &a)))
	{
		EndIdentification(h);
		return N_E_OUT_OF_MEMORY;
	}
	return N_OK;
}

static int IdentifyNext(int kind, Engine *h, const void *t, size_t s, void *pDetails, double *pScore)
{
	Parsed a, b;
	int r;
	CHECK_ENGINE(h, kind);
	if (!pScore) return N_E_ARGUMENT_NULL;
	if (!h->probe) return N_E_INVALID_OPERATION;
	if (pDetails && pDetails != h->details) return N_E_ARGUMENT;
	if ((r = Parse(kind, h->probe, h->probeSize, &a)) < 0 || (r = Parse(kind, t, s, &b)) < 0) return r;
	return Compare(h, &a, &b, pDetails, pScore);
}

static int IdentifyEnd(int kind, Engine *h)
{
	CHECK_ENGINE(h, kind);
	if (!h->probe) return N_E_INVALID_OPERATION;
	EndIdentification(h);
	return N_OK;
}

/* ---- serialized match details ---- */

typedef struct
{
	uint8_t *p;
	size_t n, pos;
	int reading, error;
} Codec;

static void Field(Codec *c, void *value, size_t size)
{
	if (c->error) return;
	if (c->pos + size > c->n)
	{
		c->error = N_E_FORMAT;
		return;
	}
	if (c->reading) memcpy(value, c->p + c->pos, size);
	else if (c->p) memcpy(c->p + c->pos, value, size);
	c->pos += size;
}

#define I32(c, v) Field(c, v, 4)

/* Writes the block *pb, or reads one into *pb (made as it is read; freed by the caller on error). */
static void Walk(Codec *c, int kind, void **pb)
{
	int32_t i, count = 0;
	uint8_t has[2] = { 0 };
	if (kind == NFM)
	{
		NfmDetails t, *d = c->reading ? &t : *pb;
		IndexPair *pairs;
		I32(c, &d->Score); I32(c, &d->Reserved); I32(c, &d->CenterX); I32(c, &d->CenterY); Field(c, &d->Rotation, 1);
		I32(c, &d->TranslationX); I32(c, &d->TranslationY); I32(c, &d->MatedMinutiaCount);
		if (c->reading && !c->error)
		{
			if (t.MatedMinutiaCount < -1 || t.MatedMinutiaCount > NT_MAX_RECORD_COUNT) c->error = N_E_FORMAT;
			else if (!(*pb = d = NewNfm(t.MatedMinutiaCount > 0 ? t.MatedMinutiaCount : 0))) c->error = N_E_OUT_OF_MEMORY;
			else
			{
				pairs = d->MatedMinutiae;
				*d = t;
				d->MatedMinutiae = pairs;
			}
		}
		for (i = 0; !c->error && i < d->MatedMinutiaCount; i++)
		{
			I32(c, &d->MatedMinutiae[i].Index1);
			I32(c, &d->MatedMinutiae[i].Index2);
		}
	}
	if (kind == NEM)
	{
		NemDetails t, *d = c->reading ? &t : *pb;
		I32(c, &d->Score);
		if (c->reading && !c->error && (*pb = NewBlock(NEM, sizeof(NemDetails)))) *(NemDetails *)*pb = t;
		else if (c->reading && !c->error) c->error = N_E_OUT_OF_MEMORY;
	}
	if (kind == NFSM || kind == NESM)
	{
		ItemsDetails *d = *pb;
		int32_t score = d ? d->Score : 0;
		I32(c, &score);
		if (d) count = d->Count;
		I32(c, &count);
		if (c->reading && !c->error)
		{
			if (count < 0 || count > NT_MAX_RECORD_COUNT) c->error = N_E_FORMAT;
			else if (!(*pb = d = NewList(kind, count))) c->error = N_E_OUT_OF_MEMORY;
			else d->Score = score;
		}
		for (i = 0; !c->error && i < count; i++)
		{
			I32(c, &d->Items[i].Score);
			I32(c, &d->Items[i].MatchedIndex);
			Walk(c, kind == NFSM ? NFM : NEM, &d->Items[i].Details);
		}
	}
	if (kind == NLSM)
	{
		NlsmDetails t, *d = c->reading ? &t : *pb;
		Field(c, &d->Score, 8); I32(c, &d->MatchedIndex); I32(c, &d->FaceCount);
		if (c->reading && !c->error)
		{
			if (t.FaceCount < 0 || t.FaceCount > NT_MAX_RECORD_COUNT) c->error = N_E_FORMAT;
			else if (!(*pb = d = NewList(NLSM, t.FaceCount))) c->error = N_E_OUT_OF_MEMORY;
			else
			{
				d->Score = t.Score;
				d->MatchedIndex = t.MatchedIndex;
			}
		}
		for (i = 0; !c->error && i < d->FaceCount; i++)
		{
			Field(c, &d->Faces[i].Score, 8);
			I32(c, &d->Faces[i].MatchedIndex);
		}
	}
	if (kind == NM)
	{
		NMDetails t = { 0 }, *d = c->reading ? &t : *pb;
		has[0] = d->Fingers != NULL;
		has[1] = d->Faces != NULL;
		I32(c, &d->Score);
		Field(c, has, 2);
		if (c->reading && !c->error)
		{
			if (!(*pb = d = NewBlock(NM, sizeof(NMDetails)))) c->error = N_E_OUT_OF_MEMORY;
			else d->Score = t.Score;
		}
		if (has[0]) Walk(c, NFSM, (void **)&d->Fingers);
		if (has[1]) Walk(c, NLSM, (void **)&d->Faces);
	}
}

#define SERIALIZED_HEADER_SIZE 8

static int Serialize(void *pMatchDetails, void **pBuffer, size_t *pLength)
{
	const Hidden *h = HiddenOf(pMatchDetails);
	Codec c = { NULL, (size_t)-1, SERIALIZED_HEADER_SIZE, 0, 0 };
	if (!pMatchDetails || !pBuffer || !pLength) return N_E_ARGUMENT_NULL;
	if (!h) return N_E_ARGUMENT;
	Walk(&c, h->kind, &pMatchDetails);
	if (!(c.p = malloc(c.n = c.pos))) return N_E_OUT_OF_MEMORY;
	c.p[0] = 'M';
	c.p[1] = 'D';
	c.p[2] = (uint8_t)h->kind;
	c.p[3] = 1;
	NtPutU32(c.p + 4, (uint32_t)c.n);
	c.pos = SERIALIZED_HEADER_SIZE;
	Walk(&c, h->kind, &pMatchDetails);
	*pBuffer = c.p;
	*pLength = c.n;
	return N_OK;
}

static int Deserialize(int kind, const void *buffer, size_t length, void **ppMatchDetails)
{
	const uint8_t *p = buffer;
	Codec c = { (uint8_t *)buffer, 0, SERIALIZED_HEADER_SIZE, 1, 0 };
	void *d = NULL;
	if (!buffer || !ppMatchDetails) return N_E_ARGUMENT_NULL;
	if (length < SERIALIZED_HEADER_SIZE || p[0] != 'M' || p[1] != 'D' || p[2] != kind || p[3] != 1) return N_E_FORMAT;
	if ((c.n = NtGetU32(p + 4)) > length || c.n < SERIALIZED_HEADER_SIZE) return N_E_FORMAT;
	Walk(&c, kind, &d);
	if (!c.error && c.pos != c.n) c.error = N_E_FORMAT;
	if (c.error)
	{
		FreeBlock(d);
		return c.error;
	}
	*ppMatchDetails = d;
	return N_OK;
}

static int SerializeToStream(void *pMatchDetails, NStreamRec *hStream)
{
	void *buffer;
	size_t length;
	int r;
	if (!hStream) return N_E_ARGUMENT_NULL;
	if ((r = Serialize(pMatchDetails, &buffer, &length)) < 0) return r;
	r = hStream->Write(buffer, (int)length);
	free(buffer);
	return r < 0 ? r : N_OK;
}

static int ReadFully(NStreamRec *s, uint8_t *p, size_t count)
{
	while (count)
	{
		int n = s->Read(p, (int)count);
		if (n < 0) return n;
		if (!n) return N_E_FORMAT;
		p += n;
		count -= n;
	}
	return N_OK;
}

static int DeserializeFromStream(int kind, NStreamRec *hStream, void **ppMatchDetails)
{
	uint8_t header[SERIALIZED_HEADER_SIZE], *buffer;
	size_t length;
	int r;
	if (!hStream || !ppMatchDetails) return N_E_ARGUMENT_NULL;
	if ((r = ReadFully(hStream, header, sizeof header)) < 0) return r;
	if ((length = NtGetU32(header + 4)) < SERIALIZED_HEADER_SIZE || length > (1u << 24)) return N_E_FORMAT;
	if (!(buffer = malloc(length))) return N_E_OUT_OF_MEMORY;
	memcpy(buffer, header, sizeof header);
	if ((r = ReadFully(hStream, buffer + sizeof header, length - sizeof header)) >= 0) r = Deserialize(kind, buffer, length, ppMatchDetails);
	free(buffer);
	return r;
}

/* ---- entry points ---- */

#define ENGINE_API(X, KIND) \
	N_API int X##Create(Engine **phMatcher) \
	{ \
		Engine *model = Resolve(KIND, NULL); \
		if (!phMatcher) return N_E_ARGUMENT_NULL; \
		if (!model || !(*phMatcher = NewEngine(KIND))) return N_E_OUT_OF_MEMORY; \
		CopyParams(*phMatcher, model); \
		return N_OK; \
	} \
	N_API void X##Free(Engine *hMatcher) \
	{ \
		if (hMatcher && hMatcher->magic == ENGINE_MAGIC && hMatcher->kind == KIND) FreeEngine(hMatcher); \
	} \
	N_API int X##CopyParameters(Engine *hDstMatcher, Engine *hSrcMatcher) \
	{ \
		CHECK_ENGINE(hDstMatcher, KIND); \
		CHECK_ENGINE(hSrcMatcher, KIND); \
		CopyParams(hDstMatcher, hSrcMatcher); \
		return N_OK; \
	} \
	N_API int X##IdentifyEnd(Engine *hMatcher) \
	{ \
		return IdentifyEnd(KIND, hMatcher); \
	}

#define PARAMETERS_API(X, KIND) \
	N_API int X##GetParameter(Engine *hMatcher, uint32_t parameterId, void *pValue) \
	{ \
		return GetParameter(KIND, hMatcher, 0, parameterId, pValue); \
	} \
	N_API int X##SetParameter(Engine *hMatcher, uint32_t parameterId, const void *pValue) \
	{ \
		return SetParameter(KIND, hMatcher, 0, parameterId, pValue); \
	}

#define PART_PARAMETERS_API(X, KIND) \
	N_API int X##GetParameter(Engine *hMatcher, uint16_t partId, uint32_t parameterId, void *pValue) \
	{ \
		return GetParameter(KIND, hMatcher, partId, parameterId, pValue); \
	} \
	N_API int X##SetParameter(Engine *hMatcher, uint16_t partId, uint32_t parameterId, const void *pValue) \
	{ \
		return SetParameter(KIND, hMatcher, partId, parameterId, pValue); \
	}

#define MATCH_API(X, KIND, ScoreType) \
	N_API int X##Verify(Engine *hMatcher, const void *template1, size_t template1Size, const void *template2, size_t template2Size, \
		void **ppMatchDetails, ScoreType *pScore) \
	{ \
		double score; \
		int r = Verify(KIND, hMatcher, template1, template1Size, template2, template2Size, ppMatchDetails, &score); \
		if (r >= 0) *pScore = (ScoreType)score; \
		return r; \
	} \
	N_API int X##IdentifyStart(Engine *hMatcher, const void *templ, size_t templSize, void **ppMatchDetails) \
	{ \
		return IdentifyStart(KIND, hMatcher, templ, templSize, ppMatchDetails); \
	} \
	N_API int X##IdentifyNext(Engine *hMatcher, const void *templ, size_t templSize, void *pMatchDetails, ScoreType *pScore) \
	{ \
		double score; \
		int r = IdentifyNext(KIND, hMatcher, templ, templSize, pMatchDetails, &score); \
		if (r >= 0) *pScore = (ScoreType)score; \
		return r; \
	}

#define DETAILS_API(X, KIND) \
	N_API int X##MatchDetailsDeserialize(const void *buffer, size_t bufferLength, void **ppMatchDetails) \
	{ \
		return Deserialize(KIND, buffer, bufferLength, ppMatchDetails); \
	} \
	N_API int X##MatchDetailsDeserializeFromStream(NStreamRec *hStream, void **ppMatchDetails) \
	{ \
		return DeserializeFromStream(KIND, hStream, ppMatchDetails); \
	} \
	N_API void X##MatchDetailsFree(void *pMatchDetails) \
	{ \
		FreeBlock(pMatchDetails); \
	} \
	N_API int X##MatchDetailsSerialize(void *pMatchDetails, void **pBuffer, size_t *pBufferLength) \
	{ \
		return Serialize(pMatchDetails, pBuffer, pBufferLength); \
	} \
	N_API int X##MatchDetailsSerializeToStream(void *pMatchDetails, NStreamRec *hStream) \
	{ \
		return SerializeToStream(pMatchDetails, hStream); \
	}

ENGINE_API(Nfm, NFM) PARAMETERS_API(Nfm, NFM) MATCH_API(Nfm, NFM, int32_t) DETAILS_API(Nfm, NFM)
ENGINE_API(Nem, NEM) PARAMETERS_API(Nem, NEM) MATCH_API(Nem, NEM, int32_t) DETAILS_API(Nem, NEM)
ENGINE_API(Nfsm, NFSM) PART_PARAMETERS_API(Nfsm, NFSM) MATCH_API(Nfsm, NFSM, int32_t) DETAILS_API(Nfsm, NFSM)
ENGINE_API(Nesm, NESM) PART_PARAMETERS_API(Nesm, NESM) MATCH_API(Nesm, NESM, int32_t) DETAILS_API(Nesm, NESM)
ENGINE_API(Nlsm, NLSM) PART_PARAMETERS_API(Nlsm, NLSM) MATCH_API(Nlsm, NLSM, double) DETAILS_API(Nlsm, NLSM)
ENGINE_API(NM, NM) PART_PARAMETERS_API(NM, NM) MATCH_API(NM, NM, int32_t) DETAILS_API(NM, NM)
ENGINE_API(Nlm, NLM) PARAMETERS_API(Nlm, NLM)

/* Nlm gives no match details. */
N_API int NlmVerify(Engine *hMatcher, const void *template1, size_t template1Size, const void *template2, size_t template2Size, double *pScore)
{
	return Verify(NLM, hMatcher, template1, template1Size, template2, template2Size, NULL, pScore);
}

N_API int NlmIdentifyStart(Engine *hMatcher, const void *templ, size_t templSize)
{
	return IdentifyStart(NLM, hMatcher, templ, templSize, NULL);
}

N_API int NlmIdentifyNext(Engine *hMatcher, const void *templ, size_t templSize, double *pScore)
{
	return IdentifyNext(NLM, hMatcher, templ, templSize, NULL, pScore);
}
