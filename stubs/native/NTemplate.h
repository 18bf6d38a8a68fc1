/*
 * NTemplate.h - interface and byte format of the stand-in for the native template library
 * NTemplate.dll (see NTemplate.c), for the stand-ins that make or read templates (the face
 * extractor and the matchers). Records and templates are saved in the simple format below, which is
 * this stand-in's own; what is saved reads back the same.
 *
 * All numbers are little-endian, with no padding. Every record and template starts with a
 * two-letter tag, major version 1, minor version 0, its whole size in bytes (header included) and
 * its header size; Check, CreateFromMemory and Unpack refuse (N_E_FORMAT) a buffer shorter than that
 * size (a truncated buffer), another tag or major version, or parts that don't add up to the size.
 *
 * Record (finger "FR", face "LR", iris "ER"), header of 8 bytes:
 *   0 tag[2]   2 u8 major (1)   3 u8 minor (0)   4 u16 size   6 u8 header size (8)   7 u8 0
 * Finger record body:
 *   8 u16 width          10 u16 height        12 u16 horz resolution   14 u16 vert resolution (ppi)
 *  16 u8 position       17 u8 impression type 18 u8 pattern class     19 u8 quality (0-100)
 *  20 u8 G              21 u8 minutia format  22 u8 ridge counts type  23 u8 0
 *  24 u16 CBEFF product type
 *  26 u8 minutia count  27 u8 core count      28 u8 delta count        29 u8 double core count
 *  30 the minutiae, 9 bytes each:  u16 x, u16 y, u8 type, u8 direction, u8 quality, u8 curvature, u8 g
 *     then the cores, 6 bytes each:  u16 x, u16 y, i16 direction
 *     then the deltas, 10 bytes each: u16 x, u16 y, i16 direction1, i16 direction2, i16 direction3
 *     then the double cores, 4 bytes each: u16 x, u16 y
 *     (x, y in pixels; a direction is 256 units a turn, -1 for none)
 * Face record body:  8 u8 quality, 9-11 0, 12.. features (size - 12 bytes, opaque to this library)
 * Iris record body:  8 u16 width, 10 u16 height, 12 u8 position, 13 u8 quality, 14-15 0,
 *                   16.. features (size - 16 bytes, opaque to this library)
 *
 * Template of records (fingers "FT", faces "LT", irises "ET"), header of 12 bytes:
 *   0 tag[2]   2 u8 major (1)   3 u8 minor (0)   4 u32 size   8 u8 header size (12)
 *   9 u8 record count (at most 255)   10-11 0;  then the records ("FR", "LR" or "ER") one after another.
 *
 * Multi-part template ("NT"), header of 24 bytes:
 *   0 tag[2]   2 u8 major (1)   3 u8 minor (0)   4 u32 size   8 u8 header size (24)   9-11 0
 *  12 u32 fingers template size   16 u32 faces template size   20 u32 irises template size (0: absent)
 *   then the present parts in that order ("FT", "LT", "ET").
 */
#ifndef STUB_NTEMPLATE_H
#define STUB_NTEMPLATE_H

#include <math.h>
#include "NCore.h"

#define NT_TAG(a, b) ((uint16_t)((a) | ((b) << 8))) /* a tag as the u16 at offset 0 */
#define NT_MAJOR_VERSION 1
#define NT_MINOR_VERSION 0
#define NT_RECORD_HEADER_SIZE 8
#define NT_TEMPLATE_HEADER_SIZE 12
#define NT_NTEMPLATE_HEADER_SIZE 24
#define NT_FRECORD_ITEMS_OFFSET 30
#define NT_LRECORD_FEATURES_OFFSET 12
#define NT_ERECORD_FEATURES_OFFSET 16
#define NT_MAX_RECORD_COUNT 255

/* Little-endian reads and writes of the format's numbers. */
static inline uint16_t NtGetU16(const uint8_t *p) { return (uint16_t)(p[0] | (p[1] << 8)); }
static inline uint32_t NtGetU32(const uint8_t *p) { return p[0] | (p[1] << 8) | (p[2] << 16) | ((uint32_t)p[3] << 24); }
static inline void NtPutU16(uint8_t *p, uint16_t v) { p[0] = (uint8_t)v; p[1] = (uint8_t)(v >> 8); }
static inline void NtPutU32(uint8_t *p, uint32_t v) { NtPutU16(p, (uint16_t)v); NtPutU16(p + 2, (uint16_t)(v >> 16)); }

/* The values of a finger record, as the wrappers pass them (NFValueTypes.cs). */
typedef struct { uint16_t X, Y; uint8_t Type, Direction, Quality, Curvature, G; } NFMinutia;
typedef struct { uint16_t X, Y; int16_t Direction; } NFCore;
typedef struct { uint16_t X, Y; int16_t Direction1, Direction2, Direction3; } NFDelta;
typedef struct { uint16_t X, Y; } NFDoubleCore;

/* Validation and unpacking of saved buffers: N_OK, or N_E_FORMAT for a malformed or truncated one.
   Unpack hands out pointers into the buffer (arrays of NT_MAX_RECORD_COUNT entries for records). */
N_API int NFRecordCheck(const void *buffer, size_t bufferSize);
N_API int NLRecordCheck(const void *buffer, size_t bufferSize);
N_API int NERecordCheck(const void *buffer, size_t bufferSize);
N_API int NFTemplateCheck(const void *buffer, size_t bufferSize);
N_API int NLTemplateCheck(const void *buffer, size_t bufferSize);
N_API int NETemplateCheck(const void *buffer, size_t bufferSize);
N_API int NTemplateCheck(const void *buffer, size_t bufferSize);
N_API int NFTemplateUnpack(const void *buffer, size_t bufferSize, uint8_t *pMajorVersion, uint8_t *pMinorVersion,
	uint32_t *pSize, uint8_t *pHeaderSize, int *pRecordCount, const void **arRecords, size_t *arRecordSizes);
N_API int NLTemplateUnpack(const void *buffer, size_t bufferSize, uint8_t *pMajorVersion, uint8_t *pMinorVersion,
	uint32_t *pSize, uint8_t *pHeaderSize, int *pRecordCount, const void **arRecords, size_t *arRecordSizes);
N_API int NETemplateUnpack(const void *buffer, size_t bufferSize, uint8_t *pMajorVersion, uint8_t *pMinorVersion,
	uint32_t *pSize, uint8_t *pHeaderSize, int *pRecordCount, const void **arRecords, size_t *arRecordSizes);
N_API int NTemplateUnpack(const void *buffer, size_t bufferSize, uint8_t *pMajorVersion, uint8_t *pMinorVersion,
	uint32_t *pSize, uint8_t *pHeaderSize, const void **pFingers, size_t *pFingersSize, const void **pFaces,
	size_t *pFacesSize, const void **pIrises, size_t *pIrisesSize);

/* Similarity (0-100) of two face or iris feature vectors, as the matcher scores them and the face
   extractor's generalization checks them: 100 (2r - 1) for the correlation r of the bytes, at least
   0 (so r = 0.8 gives 60). Two
   square grids of different sides are compared after averaging the larger one down to the smaller
   side, when that side divides it (a compressed face record against a full one); otherwise vectors of
   different lengths score 0. */
static inline double NtFeatureSimilarity(const uint8_t *a, size_t na, const uint8_t *b, size_t nb)
{
	size_t side = 0, factor = 1, n, i, j, k;
	double sa = 0, sb = 0, saa = 0, sbb = 0, sab = 0, va, vb, r;
	if (na > nb) return NtFeatureSimilarity(b, nb, a, na);
	if (na < 2) return 0;
	if (na != nb)
	{
		while ((side + 1) * (side + 1) <= na) side++;
		while (side * factor * side * factor < nb) factor++;
		if (side * side != na || side * factor * side * factor != nb) return 0;
	}
	for (n = 0; n < na; n++)
	{
		va = a[n];
		vb = 0;
		if (factor == 1) vb = b[n];
		else
		{
			for (i = 0; i < factor; i++)
				for (j = 0, k = ((n / side) * factor + i) * side * factor + (n % side) * factor; j < factor; j++) vb += b[k + j];
			vb /= factor * factor;
		}
		sa += va;
		sb += vb;
		saa += va * va;
		sbb += vb * vb;
		sab += va * vb;
	}
	va = saa - sa * sa / na;
	vb = sbb - sb * sb / na;
	if (va <= 0 || vb <= 0) return 0;
	r = (sab - sa * sb / na) / sqrt(va * vb);
	return r > .5 ? 100 * (2 * r - 1) : 0;
}

#endif
