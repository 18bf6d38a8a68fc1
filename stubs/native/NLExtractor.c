/*
 * NLExtractor.c - stand-in for the native face extractor NLExtractor.dll that NLExtractor and
 * VLExtractor (005_NeurotecBiometrics) wrap; built into libNLExtractor.so, which Mono loads for
 * DllImport("NLExtractor.dll"). It reads the grayscale images of the image stand-in (libNImages.so)
 * and makes face templates ("LT" templates of "LR" records, see NTemplate.h) through the template
 * stand-in (libNTemplate.so). Plain C written from the callers; everything is computed from the pixels:
 *  - faces: every square window whose side lies in the IOD range (side = 2.5 IOD) is scored by how
 *    much darker its two eye zones are than the bridge between them, the cheeks and the forehead,
 *    relative to the window's contrast, less the difference between the eyes (confidence 0-100);
 *    of overlapping windows the best is kept;
 *  - eyes: the darkest small box in each eye zone of a face;
 *  - features: a 16 x 16 grid of box means in a frame set by the eyes (it follows their distance and
 *    angle), normalized to mean 128; the quality is the grid's contrast;
 *  - a sequence (ExtractStart/ExtractNext) keeps the best records of its frames; its liveness is how
 *    much the features change from frame to frame (a still picture doesn't change); compress halves
 *    the grid's side; generalize averages the records of templates that agree with their average.
 */
#include <stdlib.h>
#include <string.h>
#include "NImages.h"
#include "NTemplate.h"

/* The face template calls of the template stand-in that this one uses. */
typedef struct NLTemplateRec_ *HNLTemplate;
int NLTemplateCreateFromMemory(const void *buffer, size_t bufferSize, uint32_t flags, void *pInfo, HNLTemplate *phTemplate);
int NLTemplateGetSize(HNLTemplate hTemplate, uint32_t flags, size_t *pSize);
int NLTemplateSaveToMemory(HNLTemplate hTemplate, void *buffer, size_t bufferSize, uint32_t flags, size_t *pSize);

/* NleExtractionStatus */
enum
{
	S_NONE = 0, S_TEMPLATE_CREATED = 1, S_FACE_NOT_DETECTED = 2, S_EYES_NOT_DETECTED = 3, S_TOO_CLOSE_TO_BORDER = 4,
	S_QUALITY_FAILED = 100, S_LIVENESS_FAILED = 200
};

/* NleFace, NleEyes and NleDetectionDetails as the wrapper marshals them (Rectangle, Point, bool as int32). */
typedef struct { int32_t X, Y, Width, Height; double Confidence; } NleFace;
typedef struct { int32_t X, Y; } NPoint;
typedef struct { NPoint First; double FirstConfidence; NPoint Second; double SecondConfidence; } NleEyes;
typedef struct { NBool FaceAvailable; NleFace Face; NBool EyesAvailable; NleEyes Eyes; } NleDetectionDetails;

#define GRID 16
#define FEATURES (GRID * GRID)
#define MIN_EYE_CONFIDENCE 10.0

enum { P_MIN_IOD, P_MAX_IOD, P_FACE_CONFIDENCE, P_FAVOR_LARGEST, P_QUALITY, P_GENERALIZATION, P_USE_LIVENESS, P_LIVENESS, P_MAX_RECORDS, PARAM_COUNT };
static const NParamDef Params[PARAM_COUNT] =
{
	{ 10101, N_TYPE_INT32, 1, 100000, 20 }, { 10102, N_TYPE_INT32, 1, 100000, 4000 },
	{ 10103, N_TYPE_DOUBLE, 0, 100, 50 }, { 10104, N_TYPE_BOOLEAN, 0, 1, 0 },
	{ 10350, N_TYPE_BYTE, 0, 255, 0 }, { 10501, N_TYPE_DOUBLE, 0, 100, 60 },
	{ 10402, N_TYPE_BOOLEAN, 0, 1, 0 }, { 10403, N_TYPE_DOUBLE, 0, 100, 50 },
	{ 10408, N_TYPE_INT32, 1, NT_MAX_RECORD_COUNT, 10 }
};

/* A face record: quality and features (FEATURES bytes, fewer once compressed). */
typedef struct
{
	uint8_t quality;
	size_t size;
	uint8_t features[FEATURES];
} Face;

#define EXTRACTOR_MAGIC 0x584C454Eu
typedef struct
{
	uint32_t magic;
	double params[PARAM_COUNT];
	/* the sequence started by ExtractStart: frames left, records kept, liveness */
	int framesLeft, kept, capacity, lastStatus, hasPrevious;
	double liveness;
	uint8_t previous[FEATURES];
	Face *faces;
} Extractor;

static Extractor Library; /* the library-wide parameters (a zero handle), defaults for new extractors */

static Extractor *Resolve(Extractor *h)
{
	int i;
	if (h) return h->magic == EXTRACTOR_MAGIC ? h : NULL;
	if (!Library.magic)
	{
		Library.magic = EXTRACTOR_MAGIC;
		for (i = 0; i < PARAM_COUNT; i++) Library.params[i] = Params[i].Default;
	}
	return &Library;
}

#define CHECK_EXTRACTOR(h) \
	if (!(h)) return N_E_ARGUMENT_NULL; \
	if ((h)->magic != EXTRACTOR_MAGIC) return N_E_ARGUMENT;

/* ---- images: summed-area tables of the pixels and of their squares ---- */

typedef struct
{
	int width, height;
	double *sum, *sq;
} Image;

static void FreeImage(Image *g)
{
	free(g->sum);
	free(g->sq);
}

static int LoadImage(HNImage hImage, Image *g)
{
	NPixelFormat format;
	uint32_t width, height;
	size_t stride, w1;
	uint8_t *pixels;
	int r, x, y;
	memset(g, 0, sizeof *g);
	if (!hImage) return N_E_ARGUMENT_NULL;
	if ((r = NImageGetPixelFormat(hImage, &format)) < 0 || (r = NImageGetWidth(hImage, &width)) < 0 || (r = NImageGetHeight(hImage, &height)) < 0
		|| (r = NImageGetStride(hImage, &stride)) < 0 || (r = NImageGetPixels(hImage, (void **)&pixels)) < 0) return r;
	if (format.Value != NPF_GRAYSCALE) return N_E_ARGUMENT;
	g->width = (int)width;
	g->height = (int)height;
	w1 = width + 1;
	g->sum = calloc(w1 * (height + 1), sizeof(double));
	g->sq = calloc(w1 * (height + 1), sizeof(double));
	if (!g->sum || !g->sq)
	{
		FreeImage(g);
		return N_E_OUT_OF_MEMORY;
	}
	for (y = 0; y < g->height; y++)
	{
		double row = 0, rowSq = 0;
		for (x = 0; x < g->width; x++)
		{
			double v = pixels[y * stride + x];
			row += v;
			rowSq += v * v;
			g->sum[(y + 1) * w1 + x + 1] = g->sum[y * w1 + x + 1] + row;
			g->sq[(y + 1) * w1 + x + 1] = g->sq[y * w1 + x + 1] + rowSq;
		}
	}
	return N_OK;
}

/* Mean (and deviation, if asked) of the box [x0, x1) x [y0, y1), clipped to the image; 0 if empty. */
static double Mean(const Image *g, int x0, int y0, int x1, int y1, double *pDeviation)
{
	size_t w1 = g->width + 1;
	double area, s, q;
	if (x0 < 0) x0 = 0;
	if (y0 < 0) y0 = 0;
	if (x1 > g->width) x1 = g->width;
	if (y1 > g->height) y1 = g->height;
	if (pDeviation) *pDeviation = 0;
	if (x0 >= x1 || y0 >= y1) return 0;
	area = (double)(x1 - x0) * (y1 - y0);
	s = (g->sum[y1 * w1 + x1] - g->sum[y0 * w1 + x1] - g->sum[y1 * w1 + x0] + g->sum[y0 * w1 + x0]) / area;
	q = (g->sq[y1 * w1 + x1] - g->sq[y0 * w1 + x1] - g->sq[y1 * w1 + x0] + g->sq[y0 * w1 + x0]) / area;
	if (pDeviation) *pDeviation = q > s * s ? sqrt(q - s * s) : 0;
	return s;
}

/* Mean of a zone of the square window (x, y, side s), given in fractions of the side. */
static double Zone(const Image *g, int x, int y, int s, double fx0, double fy0, double fx1, double fy1)
{
	return Mean(g, x + (int)(fx0 * s), y + (int)(fy0 * s), x + (int)(fx1 * s), y + (int)(fy1 * s), NULL);
}

/* ---- detection ---- */

static double Faceness(const Image *g, int x, int y, int s)
{
	double deviation, left, right, eyes, m;
	Mean(g, x, y, x + s, y + s, &deviation);
	if (deviation < 8) deviation = 8;
	left = Zone(g, x, y, s, .15, .25, .45, .45);
	right = Zone(g, x, y, s, .55, .25, .85, .45);
	eyes = (left + right) / 2;
	m = fmin(Zone(g, x, y, s, .45, .25, .55, .4), Zone(g, x, y, s, .15, .5, .85, .7)) - eyes;
	m = (m - fabs(left - right) / 2) / deviation;
	return m > 0 ? 100 * m / (m + 0.5) : 0;
}

static int ByConfidence(const void *a, const void *b)
{
	const NleFace *f = a, *g = b;
	if (f->Confidence != g->Confidence) return f->Confidence < g->Confidence ? 1 : -1;
	if (f->Width != g->Width) return g->Width - f->Width;
	return f->Y != g->Y ? f->Y - g->Y : f->X - g->X;
}

static int Overlap(const NleFace *a, const NleFace *b)
{
	int w = (a->X + a->Width < b->X + b->Width ? a->X + a->Width : b->X + b->Width) - (a->X > b->X ? a->X : b->X);
	int h = (a->Y + a->Height < b->Y + b->Height ? a->Y + a->Height : b->Y + b->Height) - (a->Y > b->Y ? a->Y : b->Y);
	int smaller = a->Width < b->Width ? a->Width : b->Width;
	return w > 0 && h > 0 && (double)w * h > 0.3 * smaller * smaller;
}

/* All faces, best first (malloc'ed, *pCount of them). */
static int DetectFaces(const Extractor *e, const Image *g, NleFace **pFaces, int *pCount)
{
	NleFace *faces = NULL, *grown;
	int count = 0, capacity = 0, kept = 0, i, j, s, x, y;
	int sMin = (int)(2.5 * e->params[P_MIN_IOD]), sMax = (int)(2.5 * e->params[P_MAX_IOD]);
	if (sMin < 16) sMin = 16;
	if (sMax > g->width) sMax = g->width;
	if (sMax > g->height) sMax = g->height;
	for (s = sMin; s <= sMax; s += s / 10 > 1 ? s / 10 : 1)
	{
		int step = s / 16 > 1 ? s / 16 : 1;
		for (y = 0; y + s <= g->height; y += step)
			for (x = 0; x + s <= g->width; x += step)
			{
				double c = Faceness(g, x, y, s);
				if (c <= 0 || c < e->params[P_FACE_CONFIDENCE]) continue;
				if (count == capacity)
				{
					if (!(grown = realloc(faces, (capacity = capacity * 2 + 64) * sizeof(NleFace))))
					{
						free(faces);
						return N_E_OUT_OF_MEMORY;
					}
					faces = grown;
				}
				faces[count].X = x;
				faces[count].Y = y;
				faces[count].Width = faces[count].Height = s;
				faces[count++].Confidence = c;
			}
	}
	if (count) qsort(faces, count, sizeof(NleFace), ByConfidence);
	for (i = 0; i < count; i++)
	{
		for (j = 0; j < kept && !Overlap(&faces[j], &faces[i]); j++) {}
		if (j == kept) faces[kept++] = faces[i];
	}
	*pFaces = faces;
	*pCount = kept;
	return N_OK;
}

/* The most confident face, or the largest one when FavorLargestFace is set; 0 if there is none. */
static int DetectFace(const Extractor *e, const Image *g, NleFace *pFace)
{
	NleFace *faces;
	int count, i, best = 0, r;
	memset(pFace, 0, sizeof *pFace);
	if ((r = DetectFaces(e, g, &faces, &count)) < 0) return r;
	if (e->params[P_FAVOR_LARGEST])
		for (i = 1; i < count; i++) if (faces[i].Width > faces[best].Width) best = i;
	if (count) *pFace = faces[best];
	free(faces);
	return count ? 1 : 0;
}

/* The darkest box of side about s/12 in a zone of the face, and how much darker it is than the zone. */
static void FindEye(const Image *g, const NleFace *f, double fx0, double fx1, NPoint *p, double *pConfidence)
{
	int s = f->Width, k = s / 24 > 1 ? s / 24 : 1, x, y;
	int x0 = f->X + (int)(fx0 * s), x1 = f->X + (int)(fx1 * s), y0 = f->Y + (int)(.2 * s), y1 = f->Y + (int)(.5 * s);
	double deviation, zone = Mean(g, x0, y0, x1, y1, NULL), best = 1e300, c;
	Mean(g, f->X, f->Y, f->X + s, f->Y + s, &deviation);
	if (deviation < 8) deviation = 8;
	p->X = x0;
	p->Y = y0;
	for (y = y0 > 0 ? y0 : 0; y < y1 && y < g->height; y++)
		for (x = x0 > 0 ? x0 : 0; x < x1 && x < g->width; x++)
		{
			double v = Mean(g, x - k, y - k, x + k + 1, y + k + 1, NULL);
			if (v < best)
			{
				best = v;
				p->X = x;
				p->Y = y;
			}
		}
	c = 100 * (zone - best) / deviation;
	*pConfidence = c < 0 ? 0 : c > 100 ? 100 : c;
}

static void FindEyes(const Image *g, const NleFace *face, NleEyes *eyes)
{
	FindEye(g, face, .1, .5, &eyes->First, &eyes->FirstConfidence);
	FindEye(g, face, .5, .9, &eyes->Second, &eyes->SecondConfidence);
}

/* ---- extraction ---- */

/* Samples the grid in the frame set by the eyes into the face's features; returns a status. */
static int Sample(const Image *g, const NleEyes *eyes, Face *face)
{
	double grid[FEATURES];
	double mx = (eyes->First.X + eyes->Second.X) / 2.0, my = (eyes->First.Y + eyes->Second.Y) / 2.0;
	double dx = eyes->Second.X - eyes->First.X, dy = eyes->Second.Y - eyes->First.Y, iod = sqrt(dx * dx + dy * dy);
	double h = iod * 2.5 / GRID / 2, mean = 0, deviation = 0, v;
	int i;
	if (iod < 4) return S_EYES_NOT_DETECTED;
	dx /= iod;
	dy /= iod;
	for (i = 0; i < FEATURES; i++)
	{
		double x = (-1.25 + 2.5 * (i % GRID + .5) / GRID) * iod, y = (-0.75 + 2.5 * (i / GRID + .5) / GRID) * iod;
		double px = mx + x * dx - y * dy, py = my + x * dy + y * dx;
		if (px - h < 0 || py - h < 0 || px + h > g->width || py + h > g->height) return S_TOO_CLOSE_TO_BORDER;
		mean += grid[i] = Mean(g, (int)floor(px - h), (int)floor(py - h), (int)ceil(px + h), (int)ceil(py + h), NULL);
	}
	mean /= FEATURES;
	for (i = 0; i < FEATURES; i++) deviation += (grid[i] - mean) * (grid[i] - mean);
	deviation = sqrt(deviation / FEATURES);
	face->quality = (uint8_t)(deviation * 2 > 100 ? 100 : deviation * 2);
	face->size = FEATURES;
	for (i = 0; i < FEATURES; i++)
	{
		v = 128 + 40 * (grid[i] - mean) / (deviation > 1 ? deviation : 1);
		face->features[i] = (uint8_t)(v < 0 ? 0 : v > 255 ? 255 : v + .5);
	}
	return S_TEMPLATE_CREATED;
}

/* One frame: uses the eyes of the details if they are available, else finds them in the details'
   face, or else in the detected face; fills in the details. Returns a status or a negative code. */
static int ExtractFace(const Extractor *e, const Image *g, NleDetectionDetails *d, Face *face)
{
	int r;
	if (!d->EyesAvailable)
	{
		if (!d->FaceAvailable)
		{
			if ((r = DetectFace(e, g, &d->Face)) < 0) return r;
			if (!r) return S_FACE_NOT_DETECTED;
			d->FaceAvailable = 1;
		}
		FindEyes(g, &d->Face, &d->Eyes);
		d->EyesAvailable = d->Eyes.FirstConfidence >= MIN_EYE_CONFIDENCE && d->Eyes.SecondConfidence >= MIN_EYE_CONFIDENCE;
		if (!d->EyesAvailable) return S_EYES_NOT_DETECTED;
	}
	if ((r = Sample(g, &d->Eyes, face)) != S_TEMPLATE_CREATED) return r;
	return face->quality < e->params[P_QUALITY] ? S_QUALITY_FAILED : S_TEMPLATE_CREATED;
}

static int ExtractImage(const Extractor *e, HNImage hImage, NleDetectionDetails *d, Face *face)
{
	Image g;
	int r = LoadImage(hImage, &g);
	if (r < 0) return r;
	r = ExtractFace(e, &g, d, face);
	FreeImage(&g);
	return r;
}

/* ---- templates: faces to saved templates and handles, and back ---- */

static size_t WriteTemplate(const Face *faces, int count, uint8_t *p)
{
	size_t size = NT_TEMPLATE_HEADER_SIZE, offset = NT_TEMPLATE_HEADER_SIZE;
	int i;
	for (i = 0; i < count; i++) size += NT_LRECORD_FEATURES_OFFSET + faces[i].size;
	if (!p) return size;
	memset(p, 0, NT_TEMPLATE_HEADER_SIZE);
	NtPutU16(p, NT_TAG('L', 'T'));
	p[2] = NT_MAJOR_VERSION;
	p[3] = NT_MINOR_VERSION;
	NtPutU32(p + 4, (uint32_t)size);
	p[8] = NT_TEMPLATE_HEADER_SIZE;
	p[9] = (uint8_t)count;
	for (i = 0; i < count; offset += NT_LRECORD_FEATURES_OFFSET + faces[i++].size)
	{
		uint8_t *q = p + offset;
		memset(q, 0, NT_LRECORD_FEATURES_OFFSET);
		NtPutU16(q, NT_TAG('L', 'R'));
		q[2] = NT_MAJOR_VERSION;
		q[3] = NT_MINOR_VERSION;
		NtPutU16(q + 4, (uint16_t)(NT_LRECORD_FEATURES_OFFSET + faces[i].size));
		q[6] = NT_RECORD_HEADER_SIZE;
		q[8] = faces[i].quality;
		memcpy(q + NT_LRECORD_FEATURES_OFFSET, faces[i].features, faces[i].size);
	}
	return size;
}

static int NewTemplate(const Face *faces, int count, HNLTemplate *phTemplate)
{
	size_t size = WriteTemplate(faces, count, NULL);
	uint8_t *p = malloc(size);
	int r;
	if (!p) return N_E_OUT_OF_MEMORY;
	WriteTemplate(faces, count, p);
	r = NLTemplateCreateFromMemory(p, size, 0, NULL, phTemplate);
	free(p);
	return r;
}

static int CopyTemplate(const Face *faces, int count, void *buffer, size_t bufferSize, size_t *pSize)
{
	size_t size = WriteTemplate(faces, count, NULL);
	if (!buffer) return N_E_ARGUMENT_NULL;
	if (bufferSize < size) return N_E_ARGUMENT;
	WriteTemplate(faces, count, buffer);
	*pSize = size;
	return N_OK;
}

/* Appends the records of a saved face template to *pFaces (grown with realloc). */
static int ReadTemplate(const void *buffer, size_t bufferSize, Face **pFaces, int *pCount)
{
	const void *records[NT_MAX_RECORD_COUNT];
	size_t sizes[NT_MAX_RECORD_COUNT];
	uint8_t major, minor, headerSize;
	uint32_t size;
	int count, i, r;
	Face *faces;
	if ((r = NLTemplateUnpack(buffer, bufferSize, &major, &minor, &size, &headerSize, &count, records, sizes)) < 0) return r;
	if (!(faces = realloc(*pFaces, (*pCount + count + 1) * sizeof(Face)))) return N_E_OUT_OF_MEMORY;
	*pFaces = faces;
	for (i = 0; i < count; i++)
	{
		Face *f = &faces[(*pCount)++];
		f->quality = ((const uint8_t *)records[i])[8];
		f->size = sizes[i] - NT_LRECORD_FEATURES_OFFSET;
		if (f->size > FEATURES) return N_E_FORMAT;
		memcpy(f->features, (const uint8_t *)records[i] + NT_LRECORD_FEATURES_OFFSET, f->size);
	}
	return N_OK;
}

static int ReadTemplateHandle(HNLTemplate hTemplate, Face **pFaces, int *pCount)
{
	size_t size;
	uint8_t *p;
	int r;
	if ((r = NLTemplateGetSize(hTemplate, 0, &size)) < 0) return r;
	if (!(p = malloc(size))) return N_E_OUT_OF_MEMORY;
	if ((r = NLTemplateSaveToMemory(hTemplate, p, size, 0, &size)) >= 0) r = ReadTemplate(p, size, pFaces, pCount);
	free(p);
	return r;
}

/* Compress: each record's square grid of features is averaged down to half its side. */
static void Compress(Face *faces, int count)
{
	int i;
	size_t side, x, y;
	for (i = 0; i < count; i++)
	{
		Face *f = &faces[i];
		for (side = 0; (side + 1) * (side + 1) <= f->size; side++) {}
		if (side < 2 || side % 2 || side * side != f->size) continue;
		for (y = 0; y < side / 2; y++)
			for (x = 0; x < side / 2; x++)
			{
				const uint8_t *q = f->features + 2 * y * side + 2 * x;
				f->features[y * side / 2 + x] = (uint8_t)((q[0] + q[1] + q[side] + q[side + 1] + 2) / 4);
			}
		f->size = side * side / 4;
	}
}

/* Generalize: one record with the average features of all records, if each of them agrees with
   the average at least as the generalization threshold asks; else *pCount becomes 0. */
static int Generalize(const Extractor *e, Face *faces, int *pCount)
{
	int i, count = *pCount, quality = 0;
	size_t j;
	Face average;
	if (!count) return N_OK;
	for (i = 0; i < count; i++)
	{
		if (faces[i].size != faces[0].size || !faces[0].size) return N_E_ARGUMENT;
		quality += faces[i].quality;
	}
	average.quality = (uint8_t)(quality / count);
	average.size = faces[0].size;
	for (j = 0; j < average.size; j++)
	{
		int sum = 0;
		for (i = 0; i < count; i++) sum += faces[i].features[j];
		average.features[j] = (uint8_t)((sum + count / 2) / count);
	}
	for (i = 0; i < count; i++)
		if (NtFeatureSimilarity(faces[i].features, faces[i].size, average.features, average.size) < e->params[P_GENERALIZATION])
		{
			*pCount = 0;
			return N_OK;
		}
	faces[0] = average;
	*pCount = 1;
	return N_OK;
}

/* ---- sequences ---- */

static void EndSequence(Extractor *e)
{
	free(e->faces);
	e->faces = NULL;
	e->framesLeft = e->kept = 0;
}

/* One frame of the sequence. On the last frame the status is the final one and, for
   S_TEMPLATE_CREATED, the kept records wait in e->faces for the caller, who then ends the sequence. */
static int Next(Extractor *e, HNImage hImage, NleDetectionDetails *d, int *pStatus)
{
	double motion = 0;
	Face face;
	int r, i, worst;
	if (!e->framesLeft) return N_E_INVALID_OPERATION;
	memset(d, 0, sizeof *d);
	if ((r = ExtractImage(e, hImage, d, &face)) < 0) return r;
	if (r == S_TEMPLATE_CREATED)
	{
		if (e->hasPrevious)
		{
			for (i = 0; i < FEATURES; i++) motion += abs(face.features[i] - e->previous[i]);
			motion = 20 * motion / FEATURES;
			if (motion > e->liveness) e->liveness = motion > 100 ? 100 : motion;
		}
		memcpy(e->previous, face.features, FEATURES);
		e->hasPrevious = 1;
		if (e->kept < e->capacity) e->faces[e->kept++] = face;
		else
		{
			for (i = 1, worst = 0; i < e->kept; i++) if (e->faces[i].quality < e->faces[worst].quality) worst = i;
			if (face.quality > e->faces[worst].quality) e->faces[worst] = face;
		}
	}
	else e->lastStatus = r;
	if (--e->framesLeft)
	{
		*pStatus = S_NONE;
		return N_OK;
	}
	if (!e->kept) *pStatus = e->lastStatus;
	else if (e->params[P_USE_LIVENESS] && e->liveness < e->params[P_LIVENESS]) *pStatus = S_LIVENESS_FAILED;
	else *pStatus = S_TEMPLATE_CREATED;
	return N_OK;
}

/* ---- entry points ---- */

N_API int NleCreate(Extractor **phExtractor)
{
	Extractor *e;
	if (!phExtractor) return N_E_ARGUMENT_NULL;
	if (!(e = calloc(1, sizeof(Extractor)))) return N_E_OUT_OF_MEMORY;
	memcpy(e->params, Resolve(NULL)->params, sizeof e->params);
	e->magic = EXTRACTOR_MAGIC;
	*phExtractor = e;
	return N_OK;
}

N_API int NleFree(Extractor *hExtractor)
{
	CHECK_EXTRACTOR(hExtractor);
	EndSequence(hExtractor);
	hExtractor->magic = 0;
	free(hExtractor);
	return N_OK;
}

N_API int NleGetParameter(Extractor *hExtractor, uint32_t parameterId, void *pValue)
{
	Extractor *e = Resolve(hExtractor);
	int i = NParamFind(Params, PARAM_COUNT, parameterId);
	if (!e || i < 0) return N_E_ARGUMENT;
	return NParamGet(&Params[i], e->params[i], pValue);
}

N_API int NleSetParameter(Extractor *hExtractor, uint32_t parameterId, const void *pValue)
{
	Extractor *e = Resolve(hExtractor);
	int i = NParamFind(Params, PARAM_COUNT, parameterId);
	if (!e || i < 0) return N_E_ARGUMENT;
	return NParamSet(&Params[i], pValue, &e->params[i]);
}

N_API int NleGetMaxTemplateSize(Extractor *hExtractor, size_t *pSize)
{
	CHECK_EXTRACTOR(hExtractor);
	if (!pSize) return N_E_ARGUMENT_NULL;
	*pSize = NT_TEMPLATE_HEADER_SIZE + (size_t)hExtractor->params[P_MAX_RECORDS] * (NT_LRECORD_FEATURES_OFFSET + FEATURES);
	return N_OK;
}

N_API int NleDetectFaces(Extractor *hExtractor, HNImage hImage, int *pFaceCount, NleFace **pFaces)
{
	Image g;
	int r;
	CHECK_EXTRACTOR(hExtractor);
	if (!pFaceCount || !pFaces) return N_E_ARGUMENT_NULL;
	if ((r = LoadImage(hImage, &g)) < 0) return r;
	r = DetectFaces(hExtractor, &g, pFaces, pFaceCount);
	FreeImage(&g);
	return r;
}

N_API int NleDetectFace(Extractor *hExtractor, HNImage hImage, NBool *pDetected, NleFace *pFace)
{
	Image g;
	int r;
	CHECK_EXTRACTOR(hExtractor);
	if (!pDetected || !pFace) return N_E_ARGUMENT_NULL;
	if ((r = LoadImage(hImage, &g)) < 0) return r;
	r = DetectFace(hExtractor, &g, pFace);
	FreeImage(&g);
	if (r < 0) return r;
	*pDetected = r;
	return N_OK;
}

N_API int NleDetectEyes(Extractor *hExtractor, HNImage hImage, const NleFace *pFace, NleEyes *pEyes)
{
	Image g;
	int r;
	CHECK_EXTRACTOR(hExtractor);
	if (!pFace || !pEyes) return N_E_ARGUMENT_NULL;
	if ((r = LoadImage(hImage, &g)) < 0) return r;
	FindEyes(&g, pFace, pEyes);
	FreeImage(&g);
	return N_OK;
}

N_API int NleDetectFacialFeatures(Extractor *hExtractor, HNImage hImage, const NleFace *pFace, NleDetectionDetails *pDetails)
{
	int r;
	if (!pDetails) return N_E_ARGUMENT_NULL;
	memset(pDetails, 0, sizeof *pDetails);
	if ((r = NleDetectEyes(hExtractor, hImage, pFace, &pDetails->Eyes)) < 0) return r;
	pDetails->FaceAvailable = 1;
	pDetails->Face = *pFace;
	pDetails->EyesAvailable = pDetails->Eyes.FirstConfidence >= MIN_EYE_CONFIDENCE && pDetails->Eyes.SecondConfidence >= MIN_EYE_CONFIDENCE;
	return N_OK;
}

/* Extraction from one image with the details as its start (see ExtractFace), into a template handle
   or, for the calls of the byte array API, a buffer (a size of 0 when no template was made). */
static int ExtractTemplate(Extractor *e, HNImage hImage, NleDetectionDetails *d, int *pStatus, HNLTemplate *phTemplate)
{
	Face face;
	int r;
	CHECK_EXTRACTOR(e);
	if (!pStatus || !phTemplate) return N_E_ARGUMENT_NULL;
	*phTemplate = NULL;
	if ((r = ExtractImage(e, hImage, d, &face)) < 0) return r;
	*pStatus = r;
	return r == S_TEMPLATE_CREATED ? NewTemplate(&face, 1, phTemplate) : N_OK;
}

static int ExtractBuffer(Extractor *e, HNImage hImage, NleDetectionDetails *d, void *buffer, size_t bufferSize, size_t *pSize)
{
	Face face;
	int r;
	CHECK_EXTRACTOR(e);
	if (!pSize) return N_E_ARGUMENT_NULL;
	*pSize = 0;
	if ((r = ExtractImage(e, hImage, d, &face)) < 0) return r;
	return r == S_TEMPLATE_CREATED ? CopyTemplate(&face, 1, buffer, bufferSize, pSize) : N_OK;
}

N_API int NleExtract(Extractor *hExtractor, HNImage hImage, NleDetectionDetails *pDetails, int *pStatus, HNLTemplate *phTemplate)
{
	if (!pDetails) return N_E_ARGUMENT_NULL;
	memset(pDetails, 0, sizeof *pDetails);
	return ExtractTemplate(hExtractor, hImage, pDetails, pStatus, phTemplate);
}

N_API int NleExtractUsingDetails(Extractor *hExtractor, HNImage hImage, const NleDetectionDetails *pDetails, int *pStatus, HNLTemplate *phTemplate)
{
	NleDetectionDetails d;
	if (!pDetails) return N_E_ARGUMENT_NULL;
	d = *pDetails;
	return ExtractTemplate(hExtractor, hImage, &d, pStatus, phTemplate);
}

N_API int NleExtractOld(Extractor *hExtractor, HNImage hImage, NleDetectionDetails *pDetails, void *buffer, size_t bufferSize, size_t *pSize)
{
	if (!pDetails) return N_E_ARGUMENT_NULL;
	memset(pDetails, 0, sizeof *pDetails);
	return ExtractBuffer(hExtractor, hImage, pDetails, buffer, bufferSize, pSize);
}

N_API int NleExtractUsingEyes(Extractor *hExtractor, HNImage hImage, const NleEyes *pEyes, void *buffer, size_t bufferSize, size_t *pSize)
{
	NleDetectionDetails d = { 0 };
	if (!pEyes) return N_E_ARGUMENT_NULL;
	d.EyesAvailable = 1;
	d.Eyes = *pEyes;
	return ExtractBuffer(hExtractor, hImage, &d, buffer, bufferSize, pSize);
}

N_API int NleExtractStart(Extractor *hExtractor, int durationInFrames)
{
	CHECK_EXTRACTOR(hExtractor);
	if (durationInFrames < 1) return N_E_ARGUMENT_OUT_OF_RANGE;
	EndSequence(hExtractor);
	hExtractor->capacity = (int)hExtractor->params[P_MAX_RECORDS];
	if (!(hExtractor->faces = malloc(hExtractor->capacity * sizeof(Face)))) return N_E_OUT_OF_MEMORY;
	hExtractor->framesLeft = durationInFrames;
	hExtractor->lastStatus = S_FACE_NOT_DETECTED;
	hExtractor->hasPrevious = 0;
	hExtractor->liveness = 0;
	return N_OK;
}

N_API int NleExtractNext(Extractor *hExtractor, HNImage hImage, NleDetectionDetails *pDetails, HNLTemplate *phTemplate, int *pStatus)
{
	int r;
	CHECK_EXTRACTOR(hExtractor);
	if (!pDetails || !phTemplate || !pStatus) return N_E_ARGUMENT_NULL;
	*phTemplate = NULL;
	if ((r = Next(hExtractor, hImage, pDetails, pStatus)) < 0 || hExtractor->framesLeft) return r;
	if (*pStatus == S_TEMPLATE_CREATED) r = NewTemplate(hExtractor->faces, hExtractor->kept, phTemplate);
	EndSequence(hExtractor);
	return r;
}

N_API int NleExtractNextOld(Extractor *hExtractor, HNImage hImage, NleDetectionDetails *pDetails, void *buffer, size_t bufferSize,
	size_t *pSize, NBool *pStopped)
{
	int r, status;
	CHECK_EXTRACTOR(hExtractor);
	if (!pDetails || !pSize || !pStopped) return N_E_ARGUMENT_NULL;
	*pSize = 0;
	if ((r = Next(hExtractor, hImage, pDetails, &status)) < 0) return r;
	if (!(*pStopped = !hExtractor->framesLeft)) return N_OK;
	if (status == S_TEMPLATE_CREATED) r = CopyTemplate(hExtractor->faces, hExtractor->kept, buffer, bufferSize, pSize);
	EndSequence(hExtractor);
	return r;
}

/* Compress and generalize: templates in, records changed, a template out (none when generalizing
   templates that don't agree). */
static int Finish(Face *faces, int count, int r, HNLTemplate *phTemplate)
{
	if (r >= 0 && count) r = NewTemplate(faces, count, phTemplate);
	free(faces);
	return r;
}

static int FinishOld(Face *faces, int count, int r, void *buffer, size_t bufferSize, size_t *pSize)
{
	if (r >= 0 && count) r = CopyTemplate(faces, count, buffer, bufferSize, pSize);
	free(faces);
	return r;
}

N_API int NleCompress(Extractor *hExtractor, HNLTemplate hSrcTemplate, HNLTemplate *phDstTemplate)
{
	Face *faces = NULL;
	int count = 0, r;
	CHECK_EXTRACTOR(hExtractor);
	if (!phDstTemplate) return N_E_ARGUMENT_NULL;
	*phDstTemplate = NULL;
	if ((r = ReadTemplateHandle(hSrcTemplate, &faces, &count)) >= 0) Compress(faces, count);
	return Finish(faces, count, r, phDstTemplate);
}

N_API int NleCompressOld(Extractor *hExtractor, const void *bufferSrc, size_t bufferSrcSize, void *bufferDst, size_t bufferDstSize, size_t *pSize)
{
	Face *faces = NULL;
	int count = 0, r;
	CHECK_EXTRACTOR(hExtractor);
	if (!pSize) return N_E_ARGUMENT_NULL;
	*pSize = 0;
	if ((r = ReadTemplate(bufferSrc, bufferSrcSize, &faces, &count)) >= 0) Compress(faces, count);
	return FinishOld(faces, count, r, bufferDst, bufferDstSize, pSize);
}

N_API int NleGeneralize(Extractor *hExtractor, int templateCount, const HNLTemplate *arhTemplates, HNLTemplate *phTemplate)
{
	Face *faces = NULL;
	int count = 0, r = N_OK, i;
	CHECK_EXTRACTOR(hExtractor);
	if (!phTemplate || (templateCount && !arhTemplates)) return N_E_ARGUMENT_NULL;
	if (templateCount < 0) return N_E_ARGUMENT_OUT_OF_RANGE;
	*phTemplate = NULL;
	for (i = 0; i < templateCount && r >= 0; i++) r = ReadTemplateHandle(arhTemplates[i], &faces, &count);
	if (r >= 0) r = Generalize(hExtractor, faces, &count);
	return Finish(faces, count, r, phTemplate);
}

N_API int NleGeneralizeOld(Extractor *hExtractor, int templateCount, const void **arTemplates, const size_t *arTemplateSizes,
	void *buffer, size_t bufferSize, size_t *pSize)
{
	Face *faces = NULL;
	int count = 0, r = N_OK, i;
	CHECK_EXTRACTOR(hExtractor);
	if (!pSize || (templateCount && (!arTemplates || !arTemplateSizes))) return N_E_ARGUMENT_NULL;
	if (templateCount < 0) return N_E_ARGUMENT_OUT_OF_RANGE;
	*pSize = 0;
	for (i = 0; i < templateCount && r >= 0; i++) r = ReadTemplate(arTemplates[i], arTemplateSizes[i], &faces, &count);
	if (r >= 0) r = Generalize(hExtractor, faces, &count);
	return FinishOld(faces, count, r, buffer, bufferSize, pSize);
}
