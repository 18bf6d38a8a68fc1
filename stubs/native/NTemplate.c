/*
 * NTemplate.c - stand-in for the native template library NTemplate.dll that 007_NeurotecBiometrics
 * (NFRecord, NFTemplate, NLRecord, NLTemplate, NERecord, NETemplate, NTemplate and the *Info classes)
 * wraps; built into libNTemplate.so, which Mono loads for DllImport("NTemplate.dll").
 * Plain C written from the callers: records (finger, face, iris) and templates (lists of records of
 * one kind, and the multi-part template of a fingers, a faces and an irises template) are held as
 * C structures and saved in this stand-in's own byte format, described in NTemplate.h. Loading
 * parses and checks that format and fills the info structures the *Info classes read; clones are
 * made by saving and loading. The minutiae, cores, deltas and double cores of a finger record are
 * four lists served by one generic implementation.
 */
#include <stdlib.h>
#include <string.h>
#include "NTemplate.h"

#define TAG_FR NT_TAG('F', 'R')
#define TAG_LR NT_TAG('L', 'R')
#define TAG_ER NT_TAG('E', 'R')
#define TAG_FT NT_TAG('F', 'T')
#define TAG_LT NT_TAG('L', 'T')
#define TAG_ET NT_TAG('E', 'T')
#define TAG_NT NT_TAG('N', 'T')
#define RECORD_TAG(templateTag) NT_TAG((templateTag) & 0xFF, 'R')
#define FLAG_PROCESS_FIRST_RECORD_ONLY 0x100u

/* A list of fixed-size items; an item is `words` u16 fields followed by `bytes` u8 fields. */
typedef struct
{
	int count, capacity, max;
	int words, bytes;
	size_t itemSize;
	uint8_t *items;
} ItemList;

enum { MINUTIAE, CORES, DELTAS, DOUBLE_CORES, LIST_COUNT };

static const struct { int words, bytes, max; size_t itemSize; } ListKinds[LIST_COUNT] =
{
	{ 2, 5, 255, sizeof(NFMinutia) }, { 3, 0, 15, sizeof(NFCore) }, { 5, 0, 15, sizeof(NFDelta) }, { 2, 0, 15, sizeof(NFDoubleCore) }
};

/* Every object starts with the tag of its saved form, which the entry points check. */
typedef struct
{
	uint16_t tag;
	uint16_t width, height, horzResolution, vertResolution, cbeffProductType;
	int32_t position, impressionType, patternClass, minutiaFormat, ridgeCountsType;
	uint8_t quality, g;
	ItemList lists[LIST_COUNT]; /* finger records */
	uint8_t *features;          /* face and iris records */
	size_t featuresSize;
} RecordRec;

typedef struct
{
	uint16_t tag;
	int count, capacity;
	RecordRec **records;
} TemplateRec;

enum { FINGERS, FACES, IRISES, PART_COUNT };
static const uint16_t PartTags[PART_COUNT] = { TAG_FT, TAG_LT, TAG_ET };

typedef struct
{
	uint16_t tag;
	TemplateRec *parts[PART_COUNT];
} NTemplateRec;

/* The info structures, laid out as NFRecordInfo.InfoData, NFTemplateInfo.InfoData (the same for
   faces and irises) and NTemplateInfo.InfoData. */
typedef struct { uint8_t MajorVersion, MinorVersion; uint16_t Size; uint8_t HeaderSize; } RecordInfoRec;
typedef struct
{
	uint8_t MajorVersion, MinorVersion;
	uint32_t Size;
	uint8_t HeaderSize;
	int32_t RecordCount;
	RecordInfoRec *RecordInfos;
} TemplateInfoRec;
typedef struct
{
	uint8_t MajorVersion, MinorVersion;
	uint32_t Size;
	uint8_t HeaderSize;
	TemplateInfoRec *PartInfos[PART_COUNT];
} NTemplateInfoRec;

#define CHECK_OBJECT(h, expectedTag) \
	if (!(h)) return N_E_ARGUMENT_NULL; \
	if ((h)->tag != (expectedTag)) return N_E_ARGUMENT;

/* ---- item lists ---- */

static int ListReserve(ItemList *l, int capacity)
{
	uint8_t *items;
	if (capacity < l->count || capacity > l->max) return N_E_ARGUMENT_OUT_OF_RANGE;
	items = realloc(l->items, capacity ? capacity * l->itemSize : 1);
	if (!items) return N_E_OUT_OF_MEMORY;
	l->items = items;
	l->capacity = capacity;
	return N_OK;
}

static int ListInsert(ItemList *l, int index, const void *item)
{
	int result;
	if (!item) return N_E_ARGUMENT_NULL;
	if (index < 0 || index > l->count) return N_E_ARGUMENT_OUT_OF_RANGE;
	if (l->count == l->max) return N_E_INVALID_OPERATION;
	if (l->count == l->capacity && (result = ListReserve(l, l->capacity * 2 + 4 < l->max ? l->capacity * 2 + 4 : l->max)) < 0) return result;
	memmove(l->items + (index + 1) * l->itemSize, l->items + index * l->itemSize, (l->count - index) * l->itemSize);
	memcpy(l->items + index * l->itemSize, item, l->itemSize);
	l->count++;
	return N_OK;
}

static int ListRemove(ItemList *l, int index)
{
	if (index < 0 || index >= l->count) return N_E_ARGUMENT_OUT_OF_RANGE;
	l->count--;
	memmove(l->items + index * l->itemSize, l->items + (index + 1) * l->itemSize, (l->count - index) * l->itemSize);
	return N_OK;
}

/* Copies item index to (get) or from (set) value. */
static int ListAccess(ItemList *l, int index, void *value, int set)
{
	if (!value) return N_E_ARGUMENT_NULL;
	if (index < 0 || index >= l->count) return N_E_ARGUMENT_OUT_OF_RANGE;
	if (set) memcpy(l->items + index * l->itemSize, value, l->itemSize);
	else memcpy(value, l->items + index * l->itemSize, l->itemSize);
	return N_OK;
}

static size_t ListSavedSize(const ItemList *l)
{
	return (size_t)l->count * (2 * l->words + l->bytes);
}

static uint8_t *ListWrite(const ItemList *l, uint8_t *p)
{
	int i, j;
	for (i = 0; i < l->count; i++)
	{
		const uint8_t *item = l->items + i * l->itemSize;
		uint16_t word;
		for (j = 0; j < l->words; j++, p += 2)
		{
			memcpy(&word, item + 2 * j, 2);
			NtPutU16(p, word);
		}
		for (j = 0; j < l->bytes; j++) *p++ = item[2 * l->words + j];
	}
	return p;
}

static const uint8_t *ListRead(ItemList *l, int count, const uint8_t *p)
{
	int i, j;
	for (i = 0; i < count; i++)
	{
		uint8_t *item = l->items + i * l->itemSize;
		memset(item, 0, l->itemSize);
		for (j = 0; j < l->words; j++, p += 2)
		{
			uint16_t word = NtGetU16(p);
			memcpy(item + 2 * j, &word, 2);
		}
		for (j = 0; j < l->bytes; j++) item[2 * l->words + j] = *p++;
	}
	l->count = count;
	return p;
}

/* ---- records ---- */

static RecordRec *NewRecord(uint16_t tag)
{
	int i;
	RecordRec *r = calloc(1, sizeof(RecordRec));
	if (!r) return NULL;
	r->tag = tag;
	for (i = 0; i < LIST_COUNT; i++)
	{
		r->lists[i].words = ListKinds[i].words;
		r->lists[i].bytes = ListKinds[i].bytes;
		r->lists[i].max = ListKinds[i].max;
		r->lists[i].itemSize = ListKinds[i].itemSize;
	}
	return r;
}

static void FreeRecord(RecordRec *r)
{
	int i;
	if (!r) return;
	for (i = 0; i < LIST_COUNT; i++) free(r->lists[i].items);
	free(r->features);
	free(r);
}

static size_t RecordSize(const RecordRec *r)
{
	size_t size = NT_FRECORD_ITEMS_OFFSET;
	int i;
	if (r->tag == TAG_LR) return NT_LRECORD_FEATURES_OFFSET + r->featuresSize;
	if (r->tag == TAG_ER) return NT_ERECORD_FEATURES_OFFSET + r->featuresSize;
	for (i = 0; i < LIST_COUNT; i++) size += ListSavedSize(&r->lists[i]);
	return size;
}

static void WriteRecord(const RecordRec *r, uint8_t *p)
{
	size_t size = RecordSize(r);
	int i;
	memset(p, 0, r->tag == TAG_FR ? NT_FRECORD_ITEMS_OFFSET : size - r->featuresSize);
	NtPutU16(p, r->tag);
	p[2] = NT_MAJOR_VERSION;
	p[3] = NT_MINOR_VERSION;
	NtPutU16(p + 4, (uint16_t)size);
	p[6] = NT_RECORD_HEADER_SIZE;
	if (r->tag == TAG_FR)
	{
		NtPutU16(p + 8, r->width);
		NtPutU16(p + 10, r->height);
		NtPutU16(p + 12, r->horzResolution);
		NtPutU16(p + 14, r->vertResolution);
		p[16] = (uint8_t)r->position;
		p[17] = (uint8_t)r->impressionType;
		p[18] = (uint8_t)r->patternClass;
		p[19] = r->quality;
		p[20] = r->g;
		p[21] = (uint8_t)r->minutiaFormat;
		p[22] = (uint8_t)r->ridgeCountsType;
		NtPutU16(p + 24, r->cbeffProductType);
		p += 26;
		for (i = 0; i < LIST_COUNT; i++) *p++ = (uint8_t)r->lists[i].count;
		for (i = 0; i < LIST_COUNT; i++) p = ListWrite(&r->lists[i], p);
	}
	else
	{
		if (r->tag == TAG_LR) p[8] = r->quality;
		else
		{
			NtPutU16(p + 8, r->width);
			NtPutU16(p + 10, r->height);
			p[12] = (uint8_t)r->position;
			p[13] = r->quality;
		}
		if (r->featuresSize) memcpy(p + size - r->featuresSize, r->features, r->featuresSize);
	}
}

/* Checks the record with the given tag at p (n bytes available); if pRecord is given, builds it.
   Returns the record's size or a negative code. */
static int ParseRecord(uint16_t tag, const uint8_t *p, size_t n, RecordRec **pRecord, RecordInfoRec *info)
{
	size_t size, fixed = tag == TAG_FR ? NT_FRECORD_ITEMS_OFFSET : tag == TAG_LR ? NT_LRECORD_FEATURES_OFFSET : NT_ERECORD_FEATURES_OFFSET;
	RecordRec *r;
	int i;
	if (!p) return N_E_ARGUMENT_NULL;
	if (n < NT_RECORD_HEADER_SIZE || NtGetU16(p) != tag || p[2] != NT_MAJOR_VERSION || p[6] != NT_RECORD_HEADER_SIZE) return N_E_FORMAT;
	size = NtGetU16(p + 4);
	if (size < fixed || size > n) return N_E_FORMAT;
	if (tag == TAG_FR)
	{
		size_t expected = fixed;
		for (i = 0; i < LIST_COUNT; i++)
		{
			if (p[26 + i] > ListKinds[i].max) return N_E_FORMAT;
			expected += (size_t)p[26 + i] * (2 * ListKinds[i].words + ListKinds[i].bytes);
		}
		if (expected != size) return N_E_FORMAT;
	}
	if (info)
	{
		info->MajorVersion = p[2];
		info->MinorVersion = p[3];
		info->Size = (uint16_t)size;
		info->HeaderSize = p[6];
	}
	if (!pRecord) return (int)size;
	if (!(r = NewRecord(tag))) return N_E_OUT_OF_MEMORY;
	if (tag == TAG_FR)
	{
		const uint8_t *q = p + fixed;
		r->width = NtGetU16(p + 8);
		r->height = NtGetU16(p + 10);
		r->horzResolution = NtGetU16(p + 12);
		r->vertResolution = NtGetU16(p + 14);
		r->position = p[16];
		r->impressionType = p[17];
		r->patternClass = p[18];
		r->quality = p[19];
		r->g = p[20];
		r->minutiaFormat = p[21];
		r->ridgeCountsType = p[22];
		r->cbeffProductType = NtGetU16(p + 24);
		for (i = 0; i < LIST_COUNT; i++)
		{
			if (ListReserve(&r->lists[i], p[26 + i]) < 0)
			{
				FreeRecord(r);
				return N_E_OUT_OF_MEMORY;
			}
			q = ListRead(&r->lists[i], p[26 + i], q);
		}
	}
	else
	{
		if (tag == TAG_LR) r->quality = p[8];
		else
		{
			r->width = NtGetU16(p + 8);
			r->height = NtGetU16(p + 10);
			r->position = p[12];
			r->quality = p[13];
		}
		r->featuresSize = size - fixed;
		if (r->featuresSize && !(r->features = malloc(r->featuresSize)))
		{
			FreeRecord(r);
			return N_E_OUT_OF_MEMORY;
		}
		if (r->featuresSize) memcpy(r->features, p + fixed, r->featuresSize);
	}
	*pRecord = r;
	return (int)size;
}

static int CopyRecord(const RecordRec *src, RecordRec **pCopy)
{
	size_t size = RecordSize(src);
	uint8_t *buffer = malloc(size);
	int result;
	if (!buffer) return N_E_OUT_OF_MEMORY;
	WriteRecord(src, buffer);
	result = ParseRecord(src->tag, buffer, size, pCopy, NULL);
	free(buffer);
	return result < 0 ? result : N_OK;
}

/* ---- templates of records ---- */

static void FreeTemplate(TemplateRec *t)
{
	int i;
	if (!t) return;
	for (i = 0; i < t->count; i++) FreeRecord(t->records[i]);
	free(t->records);
	free(t);
}

static int TemplateReserve(TemplateRec *t, int capacity)
{
	RecordRec **records;
	if (capacity < t->count || capacity > NT_MAX_RECORD_COUNT) return N_E_ARGUMENT_OUT_OF_RANGE;
	records = realloc(t->records, capacity ? capacity * sizeof(RecordRec *) : 1);
	if (!records) return N_E_OUT_OF_MEMORY;
	t->records = records;
	t->capacity = capacity;
	return N_OK;
}

/* Appends r to t, which then owns it; on failure frees r. */
static int TemplateAppend(TemplateRec *t, RecordRec *r, RecordRec **phRecord)
{
	int result = N_E_INVALID_OPERATION;
	if (!r) return N_E_OUT_OF_MEMORY;
	if (t->count == NT_MAX_RECORD_COUNT
		|| (t->count == t->capacity && (result = TemplateReserve(t, t->capacity * 2 + 1 < NT_MAX_RECORD_COUNT ? t->capacity * 2 + 1 : NT_MAX_RECORD_COUNT)) < 0))
	{
		FreeRecord(r);
		return result;
	}
	t->records[t->count++] = r;
	if (phRecord) *phRecord = r;
	return N_OK;
}

static size_t TemplateSize(const TemplateRec *t)
{
	size_t size = NT_TEMPLATE_HEADER_SIZE;
	int i;
	for (i = 0; i < t->count; i++) size += RecordSize(t->records[i]);
	return size;
}

static void WriteTemplateHeader(uint8_t *p, uint16_t tag, size_t size, int count)
{
	memset(p, 0, NT_TEMPLATE_HEADER_SIZE);
	NtPutU16(p, tag);
	p[2] = NT_MAJOR_VERSION;
	p[3] = NT_MINOR_VERSION;
	NtPutU32(p + 4, (uint32_t)size);
	p[8] = NT_TEMPLATE_HEADER_SIZE;
	p[9] = (uint8_t)count;
}

static void WriteTemplate(const TemplateRec *t, uint8_t *p)
{
	int i;
	WriteTemplateHeader(p, t->tag, TemplateSize(t), t->count);
	for (i = 0, p += NT_TEMPLATE_HEADER_SIZE; i < t->count; p += RecordSize(t->records[i]), i++) WriteRecord(t->records[i], p);
}

/* Checks the template with the given tag at p (n bytes available). If asked: builds it (pTemplate),
   fills info, and lists where its records are (arRecords, arRecordSizes). Returns its size or a
   negative code. */
static int ParseTemplate(uint16_t tag, const uint8_t *p, size_t n, uint32_t flags, TemplateRec **pTemplate,
	TemplateInfoRec *info, const void **arRecords, size_t *arRecordSizes)
{
	TemplateRec *t = NULL;
	size_t size, offset = NT_TEMPLATE_HEADER_SIZE;
	int i, count, result = N_E_FORMAT;
	if (!p) return N_E_ARGUMENT_NULL;
	if (n < NT_TEMPLATE_HEADER_SIZE || NtGetU16(p) != tag || p[2] != NT_MAJOR_VERSION || p[8] != NT_TEMPLATE_HEADER_SIZE) return N_E_FORMAT;
	size = NtGetU32(p + 4);
	if (size < NT_TEMPLATE_HEADER_SIZE || size > n) return N_E_FORMAT;
	count = p[9];
	if (info && count && !(info->RecordInfos = calloc(count, sizeof(RecordInfoRec)))) return N_E_OUT_OF_MEMORY;
	if (pTemplate && !(t = calloc(1, sizeof(TemplateRec))))
	{
		result = N_E_OUT_OF_MEMORY;
		goto fail;
	}
	if (t) t->tag = tag;
	for (i = 0; i < count; i++)
	{
		RecordRec *r = NULL;
		int keep = t && (i == 0 || !(flags & FLAG_PROCESS_FIRST_RECORD_ONLY));
		int recordSize = ParseRecord(RECORD_TAG(tag), p + offset, size - offset, keep ? &r : NULL, info ? &info->RecordInfos[i] : NULL);
		if ((result = recordSize) < 0 || (r && (result = TemplateAppend(t, r, NULL)) < 0)) goto fail;
		if (arRecords) arRecords[i] = p + offset;
		if (arRecordSizes) arRecordSizes[i] = recordSize;
		offset += recordSize;
	}
	if (offset != size)
	{
		result = N_E_FORMAT;
		goto fail;
	}
	if (info)
	{
		info->MajorVersion = p[2];
		info->MinorVersion = p[3];
		info->Size = (uint32_t)size;
		info->HeaderSize = p[8];
		info->RecordCount = count;
	}
	if (pTemplate) *pTemplate = t;
	return (int)size;
fail:
	FreeTemplate(t);
	if (info)
	{
		free(info->RecordInfos);
		info->RecordInfos = NULL;
	}
	return result;
}

static int CopyTemplate(const TemplateRec *src, TemplateRec **pCopy)
{
	size_t size = TemplateSize(src);
	uint8_t *buffer = malloc(size);
	int result;
	if (!buffer) return N_E_OUT_OF_MEMORY;
	WriteTemplate(src, buffer);
	result = ParseTemplate(src->tag, buffer, size, 0, pCopy, NULL, NULL, NULL);
	free(buffer);
	return result < 0 ? result : N_OK;
}

static int PackTemplate(uint16_t tag, int recordCount, const void **arRecords, const size_t *arRecordSizes, void *buffer,
	size_t bufferSize, size_t *pSize)
{
	size_t size = NT_TEMPLATE_HEADER_SIZE;
	uint8_t *p = buffer;
	int i, result;
	if (recordCount < 0 || recordCount > NT_MAX_RECORD_COUNT) return N_E_ARGUMENT_OUT_OF_RANGE;
	if (!pSize || (recordCount && (!arRecords || !arRecordSizes))) return N_E_ARGUMENT_NULL;
	for (i = 0; i < recordCount; i++)
	{
		if ((result = ParseRecord(RECORD_TAG(tag), arRecords[i], arRecordSizes[i], NULL, NULL)) < 0) return result;
		if ((size_t)result != arRecordSizes[i]) return N_E_FORMAT;
		size += arRecordSizes[i];
	}
	*pSize = size;
	if (!buffer) return N_OK;
	if (bufferSize < size) return N_E_ARGUMENT;
	WriteTemplateHeader(p, tag, size, recordCount);
	for (i = 0, p += NT_TEMPLATE_HEADER_SIZE; i < recordCount; p += arRecordSizes[i], i++) memcpy(p, arRecords[i], arRecordSizes[i]);
	return N_OK;
}

static int UnpackTemplate(uint16_t tag, const void *buffer, size_t bufferSize, uint8_t *pMajorVersion, uint8_t *pMinorVersion,
	uint32_t *pSize, uint8_t *pHeaderSize, int *pRecordCount, const void **arRecords, size_t *arRecordSizes)
{
	TemplateInfoRec info = { 0 };
	int result;
	if (!pMajorVersion || !pMinorVersion || !pSize || !pHeaderSize || !pRecordCount || !arRecords || !arRecordSizes) return N_E_ARGUMENT_NULL;
	if ((result = ParseTemplate(tag, buffer, bufferSize, 0, NULL, &info, arRecords, arRecordSizes)) < 0) return result;
	free(info.RecordInfos);
	*pMajorVersion = info.MajorVersion;
	*pMinorVersion = info.MinorVersion;
	*pSize = info.Size;
	*pHeaderSize = info.HeaderSize;
	*pRecordCount = info.RecordCount;
	return N_OK;
}

/* ---- multi-part templates ---- */

static void FreeNTemplate(NTemplateRec *t)
{
	int i;
	if (!t) return;
	for (i = 0; i < PART_COUNT; i++) FreeTemplate(t->parts[i]);
	free(t);
}

static size_t NTemplateSize(const NTemplateRec *t)
{
	size_t size = NT_NTEMPLATE_HEADER_SIZE;
	int i;
	for (i = 0; i < PART_COUNT; i++) if (t->parts[i]) size += TemplateSize(t->parts[i]);
	return size;
}

static void WriteNTemplateHeader(uint8_t *p, size_t size, const size_t *partSizes)
{
	int i;
	memset(p, 0, NT_NTEMPLATE_HEADER_SIZE);
	NtPutU16(p, TAG_NT);
	p[2] = NT_MAJOR_VERSION;
	p[3] = NT_MINOR_VERSION;
	NtPutU32(p + 4, (uint32_t)size);
	p[8] = NT_NTEMPLATE_HEADER_SIZE;
	for (i = 0; i < PART_COUNT; i++) NtPutU32(p + 12 + 4 * i, (uint32_t)partSizes[i]);
}

static void WriteNTemplate(const NTemplateRec *t, uint8_t *p)
{
	size_t partSizes[PART_COUNT];
	int i;
	for (i = 0; i < PART_COUNT; i++) partSizes[i] = t->parts[i] ? TemplateSize(t->parts[i]) : 0;
	WriteNTemplateHeader(p, NTemplateSize(t), partSizes);
	for (i = 0, p += NT_NTEMPLATE_HEADER_SIZE; i < PART_COUNT; p += partSizes[i], i++) if (t->parts[i]) WriteTemplate(t->parts[i], p);
}

static void DisposeNTemplateInfo(NTemplateInfoRec *info)
{
	int i;
	for (i = 0; i < PART_COUNT; i++)
	{
		if (info->PartInfos[i]) free(info->PartInfos[i]->RecordInfos);
		free(info->PartInfos[i]);
		info->PartInfos[i] = NULL;
	}
}

/* As ParseTemplate, for a multi-part template; parts gets where the parts are (NULL if absent). */
static int ParseNTemplate(const uint8_t *p, size_t n, uint32_t flags, NTemplateRec **pTemplate, NTemplateInfoRec *info,
	const void **parts, size_t *partSizes)
{
	NTemplateRec *t = NULL;
	uint64_t total = NT_NTEMPLATE_HEADER_SIZE;
	size_t size, offset = NT_NTEMPLATE_HEADER_SIZE;
	int i, result = N_E_FORMAT;
	if (!p) return N_E_ARGUMENT_NULL;
	if (n < NT_NTEMPLATE_HEADER_SIZE || NtGetU16(p) != TAG_NT || p[2] != NT_MAJOR_VERSION || p[8] != NT_NTEMPLATE_HEADER_SIZE) return N_E_FORMAT;
	size = NtGetU32(p + 4);
	for (i = 0; i < PART_COUNT; i++) total += NtGetU32(p + 12 + 4 * i);
	if (size > n || total != size) return N_E_FORMAT;
	if (pTemplate && !(t = calloc(1, sizeof(NTemplateRec)))) return N_E_OUT_OF_MEMORY;
	if (t) t->tag = TAG_NT;
	if (info) memset(info->PartInfos, 0, sizeof(info->PartInfos));
	for (i = 0; i < PART_COUNT; i++)
	{
		size_t partSize = NtGetU32(p + 12 + 4 * i);
		if (parts) parts[i] = partSize ? p + offset : NULL;
		if (partSizes) partSizes[i] = partSize;
		if (!partSize) continue;
		if (info && !(info->PartInfos[i] = calloc(1, sizeof(TemplateInfoRec))))
		{
			result = N_E_OUT_OF_MEMORY;
			goto fail;
		}
		result = ParseTemplate(PartTags[i], p + offset, partSize, flags, t ? &t->parts[i] : NULL, info ? info->PartInfos[i] : NULL, NULL, NULL);
		if (result < 0) goto fail;
		if ((size_t)result != partSize)
		{
			result = N_E_FORMAT;
			goto fail;
		}
		offset += partSize;
	}
	if (info)
	{
		info->MajorVersion = p[2];
		info->MinorVersion = p[3];
		info->Size = (uint32_t)size;
		info->HeaderSize = p[8];
	}
	if (pTemplate) *pTemplate = t;
	return (int)size;
fail:
	FreeNTemplate(t);
	if (info) DisposeNTemplateInfo(info);
	return result;
}

/* ---- saving ---- */

/* Reports the saved size; writes the object when a buffer is given (it must be large enough). */
static int Save(size_t size, void (*write)(const void *, uint8_t *), const void *object, void *buffer, size_t bufferSize, size_t *pSize)
{
	if (!pSize) return N_E_ARGUMENT_NULL;
	*pSize = size;
	if (!buffer) return N_OK;
	if (bufferSize < size) return N_E_ARGUMENT;
	write(object, buffer);
	return N_OK;
}

static void WriteRecordObject(const void *r, uint8_t *p) { WriteRecord(r, p); }
static void WriteTemplateObject(const void *t, uint8_t *p) { WriteTemplate(t, p); }
static void WriteNTemplateObject(const void *t, uint8_t *p) { WriteNTemplate(t, p); }

/* ---- entry points: records ---- */

#define RECORD_API(X, TAG) \
	N_API int X##RecordCheck(const void *buffer, size_t bufferSize) \
	{ \
		int result = ParseRecord(TAG, buffer, bufferSize, NULL, NULL); \
		return result < 0 ? result : N_OK; \
	} \
	N_API int X##RecordCreateFromMemory(const void *buffer, size_t bufferSize, uint32_t flags, RecordInfoRec *pInfo, RecordRec **phRecord) \
	{ \
		int result; \
		if (!phRecord) return N_E_ARGUMENT_NULL; \
		*phRecord = NULL; \
		result = ParseRecord(TAG, buffer, bufferSize, phRecord, pInfo); \
		return result < 0 ? result : N_OK; \
	} \
	N_API void X##RecordFree(RecordRec *hRecord) \
	{ \
		if (hRecord && hRecord->tag == TAG) FreeRecord(hRecord); \
	} \
	N_API int X##RecordClone(RecordRec *hRecord, RecordRec **phClone) \
	{ \
		CHECK_OBJECT(hRecord, TAG); \
		if (!phClone) return N_E_ARGUMENT_NULL; \
		return CopyRecord(hRecord, phClone); \
	} \
	N_API int X##RecordGetSize(RecordRec *hRecord, uint32_t flags, size_t *pSize) \
	{ \
		CHECK_OBJECT(hRecord, TAG); \
		return Save(RecordSize(hRecord), WriteRecordObject, hRecord, NULL, 0, pSize); \
	} \
	N_API int X##RecordSaveToMemory(RecordRec *hRecord, void *buffer, size_t bufferSize, uint32_t flags, size_t *pSize) \
	{ \
		CHECK_OBJECT(hRecord, TAG); \
		return Save(RecordSize(hRecord), WriteRecordObject, hRecord, buffer, bufferSize, pSize); \
	} \
	N_API void X##RecordInfoDispose(RecordInfoRec *pInfo) \
	{ \
		(void)pInfo; /* a record's info holds no native memory */ \
	}

RECORD_API(NF, TAG_FR)
RECORD_API(NL, TAG_LR)
RECORD_API(NE, TAG_ER)

#define PROPERTY_GET(X, TAG, Name, Type, field) \
	N_API int X##RecordGet##Name(RecordRec *hRecord, Type *pValue) \
	{ \
		CHECK_OBJECT(hRecord, TAG); \
		if (!pValue) return N_E_ARGUMENT_NULL; \
		*pValue = (Type)hRecord->field; \
		return N_OK; \
	}
/* Values are saved as one byte (enumerations) or as their own width. */
#define PROPERTY_SET(X, TAG, Name, Type, field, max) \
	N_API int X##RecordSet##Name(RecordRec *hRecord, Type value) \
	{ \
		CHECK_OBJECT(hRecord, TAG); \
		if (value < 0 || value > (max)) return N_E_ARGUMENT_OUT_OF_RANGE; \
		hRecord->field = value; \
		return N_OK; \
	}
#define PROPERTY(X, TAG, Name, Type, field, max) PROPERTY_GET(X, TAG, Name, Type, field) PROPERTY_SET(X, TAG, Name, Type, field, max)

#pragma GCC diagnostic ignored "-Wtype-limits"
PROPERTY_GET(NF, TAG_FR, Width, uint16_t, width)
PROPERTY_GET(NF, TAG_FR, Height, uint16_t, height)
PROPERTY_GET(NF, TAG_FR, HorzResolution, uint16_t, horzResolution)
PROPERTY_GET(NF, TAG_FR, VertResolution, uint16_t, vertResolution)
PROPERTY(NF, TAG_FR, Position, int32_t, position, 255)
PROPERTY(NF, TAG_FR, ImpressionType, int32_t, impressionType, 255)
PROPERTY(NF, TAG_FR, PatternClass, int32_t, patternClass, 255)
PROPERTY(NF, TAG_FR, Quality, uint8_t, quality, 255)
PROPERTY(NF, TAG_FR, G, uint8_t, g, 255)
PROPERTY(NF, TAG_FR, CbeffProductType, uint16_t, cbeffProductType, 65535)
PROPERTY(NF, TAG_FR, RidgeCountsType, int32_t, ridgeCountsType, 255)
PROPERTY(NF, TAG_FR, MinutiaFormat, int32_t, minutiaFormat, 255)
PROPERTY(NL, TAG_LR, Quality, uint8_t, quality, 255)
PROPERTY_GET(NE, TAG_ER, Width, uint16_t, width)
PROPERTY_GET(NE, TAG_ER, Height, uint16_t, height)
PROPERTY(NE, TAG_ER, Position, int32_t, position, 255)
PROPERTY(NE, TAG_ER, Quality, uint8_t, quality, 255)

N_API int NFRecordCreate(uint16_t width, uint16_t height, uint16_t horzResolution, uint16_t vertResolution, uint32_t flags, RecordRec **phRecord)
{
	RecordRec *r;
	if (!phRecord) return N_E_ARGUMENT_NULL;
	if (!(*phRecord = r = NewRecord(TAG_FR))) return N_E_OUT_OF_MEMORY;
	r->width = width;
	r->height = height;
	r->horzResolution = horzResolution;
	r->vertResolution = vertResolution;
	return N_OK;
}

N_API int NLRecordCreate(uint32_t flags, RecordRec **phRecord)
{
	if (!phRecord) return N_E_ARGUMENT_NULL;
	return (*phRecord = NewRecord(TAG_LR)) ? N_OK : N_E_OUT_OF_MEMORY;
}

N_API int NERecordCreate(uint32_t flags, RecordRec **phRecord)
{
	if (!phRecord) return N_E_ARGUMENT_NULL;
	return (*phRecord = NewRecord(TAG_ER)) ? N_OK : N_E_OUT_OF_MEMORY;
}

/* The minutiae, cores, deltas and double cores of a finger record. */
#define ITEM_LIST(hRecord, i) \
	ItemList *l; \
	CHECK_OBJECT(hRecord, TAG_FR); \
	l = &hRecord->lists[i];
#define ITEM_API(Name, Names, Type, i) \
	N_API int NFRecordGet##Name##Count(RecordRec *hRecord, int *pValue) \
	{ \
		ITEM_LIST(hRecord, i); \
		if (!pValue) return N_E_ARGUMENT_NULL; \
		*pValue = l->count; \
		return N_OK; \
	} \
	N_API int NFRecordGet##Name(RecordRec *hRecord, int index, Type *pValue) \
	{ \
		ITEM_LIST(hRecord, i); \
		return ListAccess(l, index, pValue, 0); \
	} \
	N_API int NFRecordSet##Name(RecordRec *hRecord, int index, const Type *pValue) \
	{ \
		ITEM_LIST(hRecord, i); \
		return ListAccess(l, index, (void *)pValue, 1); \
	} \
	N_API int NFRecordGet##Names(RecordRec *hRecord, Type *arValues) \
	{ \
		ITEM_LIST(hRecord, i); \
		if (!arValues) return N_E_ARGUMENT_NULL; \
		if (l->count) memcpy(arValues, l->items, l->count * l->itemSize); \
		return N_OK; \
	} \
	N_API int NFRecordGet##Name##Capacity(RecordRec *hRecord, int *pValue) \
	{ \
		ITEM_LIST(hRecord, i); \
		if (!pValue) return N_E_ARGUMENT_NULL; \
		*pValue = l->capacity; \
		return N_OK; \
	} \
	N_API int NFRecordSet##Name##Capacity(RecordRec *hRecord, int value) \
	{ \
		ITEM_LIST(hRecord, i); \
		return ListReserve(l, value); \
	} \
	N_API int NFRecordAdd##Name(RecordRec *hRecord, const Type *pValue) \
	{ \
		ITEM_LIST(hRecord, i); \
		return ListInsert(l, l->count, pValue); \
	} \
	N_API int NFRecordInsert##Name(RecordRec *hRecord, int index, const Type *pValue) \
	{ \
		ITEM_LIST(hRecord, i); \
		return ListInsert(l, index, pValue); \
	} \
	N_API int NFRecordRemove##Name(RecordRec *hRecord, int index) \
	{ \
		ITEM_LIST(hRecord, i); \
		return ListRemove(l, index); \
	} \
	N_API int NFRecordClear##Names(RecordRec *hRecord) \
	{ \
		ITEM_LIST(hRecord, i); \
		l->count = 0; \
		return N_OK; \
	}

ITEM_API(Minutia, Minutiae, NFMinutia, MINUTIAE)
ITEM_API(Core, Cores, NFCore, CORES)
ITEM_API(Delta, Deltas, NFDelta, DELTAS)
ITEM_API(DoubleCore, DoubleCores, NFDoubleCore, DOUBLE_CORES)

/* ---- entry points: templates of records ---- */

#define TEMPLATE_API(X, TAG) \
	N_API int X##TemplateCalculateSize(int recordCount, const size_t *arRecordSizes, size_t *pSize) \
	{ \
		size_t size = NT_TEMPLATE_HEADER_SIZE; \
		int i; \
		if (recordCount < 0 || recordCount > NT_MAX_RECORD_COUNT) return N_E_ARGUMENT_OUT_OF_RANGE; \
		if (!pSize || (recordCount && !arRecordSizes)) return N_E_ARGUMENT_NULL; \
		for (i = 0; i < recordCount; i++) size += arRecordSizes[i]; \
		*pSize = size; \
		return N_OK; \
	} \
	N_API int X##TemplatePack(int recordCount, const void **arRecords, const size_t *arRecordSizes, void *buffer, size_t bufferSize, size_t *pSize) \
	{ \
		return PackTemplate(TAG, recordCount, arRecords, arRecordSizes, buffer, bufferSize, pSize); \
	} \
	N_API int X##TemplateUnpack(const void *buffer, size_t bufferSize, uint8_t *pMajorVersion, uint8_t *pMinorVersion, \
		uint32_t *pSize, uint8_t *pHeaderSize, int *pRecordCount, const void **arRecords, size_t *arRecordSizes) \
	{ \
		return UnpackTemplate(TAG, buffer, bufferSize, pMajorVersion, pMinorVersion, pSize, pHeaderSize, pRecordCount, arRecords, arRecordSizes); \
	} \
	N_API int X##TemplateCheck(const void *buffer, size_t bufferSize) \
	{ \
		int result = ParseTemplate(TAG, buffer, bufferSize, 0, NULL, NULL, NULL, NULL); \
		return result < 0 ? result : N_OK; \
	} \
	N_API int X##TemplateCreate(TemplateRec **phTemplate) \
	{ \
		if (!phTemplate) return N_E_ARGUMENT_NULL; \
		if (!(*phTemplate = calloc(1, sizeof(TemplateRec)))) return N_E_OUT_OF_MEMORY; \
		(*phTemplate)->tag = TAG; \
		return N_OK; \
	} \
	N_API int X##TemplateCreateFromMemory(const void *buffer, size_t bufferSize, uint32_t flags, TemplateInfoRec *pInfo, TemplateRec **phTemplate) \
	{ \
		int result; \
		if (!phTemplate) return N_E_ARGUMENT_NULL; \
		*phTemplate = NULL; \
		result = ParseTemplate(TAG, buffer, bufferSize, flags, phTemplate, pInfo, NULL, NULL); \
		return result < 0 ? result : N_OK; \
	} \
	N_API void X##TemplateFree(TemplateRec *hTemplate) \
	{ \
		if (hTemplate && hTemplate->tag == TAG) FreeTemplate(hTemplate); \
	} \
	N_API int X##TemplateClone(TemplateRec *hTemplate, TemplateRec **phClone) \
	{ \
		CHECK_OBJECT(hTemplate, TAG); \
		if (!phClone) return N_E_ARGUMENT_NULL; \
		return CopyTemplate(hTemplate, phClone); \
	} \
	N_API int X##TemplateGetSize(TemplateRec *hTemplate, uint32_t flags, size_t *pSize) \
	{ \
		CHECK_OBJECT(hTemplate, TAG); \
		return Save(TemplateSize(hTemplate), WriteTemplateObject, hTemplate, NULL, 0, pSize); \
	} \
	N_API int X##TemplateSaveToMemory(TemplateRec *hTemplate, void *buffer, size_t bufferSize, uint32_t flags, size_t *pSize) \
	{ \
		CHECK_OBJECT(hTemplate, TAG); \
		return Save(TemplateSize(hTemplate), WriteTemplateObject, hTemplate, buffer, bufferSize, pSize); \
	} \
	N_API void X##TemplateInfoDispose(TemplateInfoRec *pInfo) \
	{ \
		if (pInfo) free(pInfo->RecordInfos); \
	} \
	N_API int X##TemplateGetRecordCount(TemplateRec *hTemplate, int *pValue) \
	{ \
		CHECK_OBJECT(hTemplate, TAG); \
		if (!pValue) return N_E_ARGUMENT_NULL; \
		*pValue = hTemplate->count; \
		return N_OK; \
	} \
	N_API int X##TemplateGetRecord(TemplateRec *hTemplate, int index, RecordRec **phRecord) \
	{ \
		CHECK_OBJECT(hTemplate, TAG); \
		if (!phRecord) return N_E_ARGUMENT_NULL; \
		if (index < 0 || index >= hTemplate->count) return N_E_ARGUMENT_OUT_OF_RANGE; \
		*phRecord = hTemplate->records[index]; \
		return N_OK; \
	} \
	N_API int X##TemplateGetRecordCapacity(TemplateRec *hTemplate, int *pValue) \
	{ \
		CHECK_OBJECT(hTemplate, TAG); \
		if (!pValue) return N_E_ARGUMENT_NULL; \
		*pValue = hTemplate->capacity; \
		return N_OK; \
	} \
	N_API int X##TemplateSetRecordCapacity(TemplateRec *hTemplate, int value) \
	{ \
		CHECK_OBJECT(hTemplate, TAG); \
		return TemplateReserve(hTemplate, value); \
	} \
	N_API int X##TemplateAddRecordFromMemory(TemplateRec *hTemplate, const void *buffer, size_t bufferSize, uint32_t flags, RecordRec **phRecord) \
	{ \
		RecordRec *r = NULL; \
		int result; \
		CHECK_OBJECT(hTemplate, TAG); \
		if (!phRecord) return N_E_ARGUMENT_NULL; \
		if ((result = ParseRecord(RECORD_TAG(TAG), buffer, bufferSize, &r, NULL)) < 0) return result; \
		return TemplateAppend(hTemplate, r, phRecord); \
	} \
	N_API int X##TemplateAddRecordCopy(TemplateRec *hTemplate, RecordRec *hSrcRecord, RecordRec **phRecord) \
	{ \
		RecordRec *r = NULL; \
		int result; \
		CHECK_OBJECT(hTemplate, TAG); \
		CHECK_OBJECT(hSrcRecord, RECORD_TAG(TAG)); \
		if (!phRecord) return N_E_ARGUMENT_NULL; \
		if ((result = CopyRecord(hSrcRecord, &r)) < 0) return result; \
		return TemplateAppend(hTemplate, r, phRecord); \
	} \
	N_API int X##TemplateRemoveRecord(TemplateRec *hTemplate, int index) \
	{ \
		CHECK_OBJECT(hTemplate, TAG); \
		if (index < 0 || index >= hTemplate->count) return N_E_ARGUMENT_OUT_OF_RANGE; \
		FreeRecord(hTemplate->records[index]); \
		hTemplate->count--; \
		memmove(hTemplate->records + index, hTemplate->records + index + 1, (hTemplate->count - index) * sizeof(RecordRec *)); \
		return N_OK; \
	} \
	N_API int X##TemplateClearRecords(TemplateRec *hTemplate) \
	{ \
		CHECK_OBJECT(hTemplate, TAG); \
		while (hTemplate->count) FreeRecord(hTemplate->records[--hTemplate->count]); \
		return N_OK; \
	}

TEMPLATE_API(NF, TAG_FT)
TEMPLATE_API(NL, TAG_LT)
TEMPLATE_API(NE, TAG_ET)

N_API int NFTemplateAddRecord(TemplateRec *hTemplate, uint16_t width, uint16_t height, uint16_t horzResolution, uint16_t vertResolution,
	uint32_t flags, RecordRec **phRecord)
{
	RecordRec *r = NULL;
	int result;
	CHECK_OBJECT(hTemplate, TAG_FT);
	if (!phRecord) return N_E_ARGUMENT_NULL;
	if ((result = NFRecordCreate(width, height, horzResolution, vertResolution, flags, &r)) < 0) return result;
	return TemplateAppend(hTemplate, r, phRecord);
}

N_API int NLTemplateAddRecord(TemplateRec *hTemplate, uint32_t flags, RecordRec **phRecord)
{
	CHECK_OBJECT(hTemplate, TAG_LT);
	if (!phRecord) return N_E_ARGUMENT_NULL;
	return TemplateAppend(hTemplate, NewRecord(TAG_LR), phRecord);
}

N_API int NETemplateAddRecord(TemplateRec *hTemplate, uint32_t flags, RecordRec **phRecord)
{
	CHECK_OBJECT(hTemplate, TAG_ET);
	if (!phRecord) return N_E_ARGUMENT_NULL;
	return TemplateAppend(hTemplate, NewRecord(TAG_ER), phRecord);
}

/* ---- entry points: multi-part templates ---- */

N_API int NTemplateCalculateSize(size_t fingersTemplateSize, size_t facesTemplateSize, size_t irisesTemplateSize, size_t *pSize)
{
	if (!pSize) return N_E_ARGUMENT_NULL;
	*pSize = NT_NTEMPLATE_HEADER_SIZE + fingersTemplateSize + facesTemplateSize + irisesTemplateSize;
	return N_OK;
}

N_API int NTemplatePack(const void *fingersTemplate, size_t fingersTemplateSize, const void *facesTemplate, size_t facesTemplateSize,
	const void *irisesTemplate, size_t irisesTemplateSize, void *buffer, size_t bufferSize, size_t *pSize)
{
	const void *parts[PART_COUNT] = { fingersTemplate, facesTemplate, irisesTemplate };
	size_t partSizes[PART_COUNT] = { fingersTemplateSize, facesTemplateSize, irisesTemplateSize };
	size_t size = NT_NTEMPLATE_HEADER_SIZE;
	uint8_t *p = buffer;
	int i, result;
	if (!pSize) return N_E_ARGUMENT_NULL;
	for (i = 0; i < PART_COUNT; i++)
	{
		if (!partSizes[i]) continue;
		if ((result = ParseTemplate(PartTags[i], parts[i], partSizes[i], 0, NULL, NULL, NULL, NULL)) < 0) return result;
		if ((size_t)result != partSizes[i]) return N_E_FORMAT;
		size += partSizes[i];
	}
	*pSize = size;
	if (!buffer) return N_OK;
	if (bufferSize < size) return N_E_ARGUMENT;
	WriteNTemplateHeader(p, size, partSizes);
	for (i = 0, p += NT_NTEMPLATE_HEADER_SIZE; i < PART_COUNT; p += partSizes[i], i++) if (partSizes[i]) memcpy(p, parts[i], partSizes[i]);
	return N_OK;
}

N_API int NTemplateUnpack(const void *buffer, size_t bufferSize, uint8_t *pMajorVersion, uint8_t *pMinorVersion,
	uint32_t *pSize, uint8_t *pHeaderSize, const void **pFingers, size_t *pFingersSize, const void **pFaces,
	size_t *pFacesSize, const void **pIrises, size_t *pIrisesSize)
{
	const void *parts[PART_COUNT];
	size_t partSizes[PART_COUNT];
	int result;
	if (!pMajorVersion || !pMinorVersion || !pSize || !pHeaderSize || !pFingers || !pFingersSize || !pFaces || !pFacesSize
		|| !pIrises || !pIrisesSize) return N_E_ARGUMENT_NULL;
	if ((result = ParseNTemplate(buffer, bufferSize, 0, NULL, NULL, parts, partSizes)) < 0) return result;
	*pMajorVersion = ((const uint8_t *)buffer)[2];
	*pMinorVersion = ((const uint8_t *)buffer)[3];
	*pSize = (uint32_t)result;
	*pHeaderSize = ((const uint8_t *)buffer)[8];
	*pFingers = parts[FINGERS];
	*pFingersSize = partSizes[FINGERS];
	*pFaces = parts[FACES];
	*pFacesSize = partSizes[FACES];
	*pIrises = parts[IRISES];
	*pIrisesSize = partSizes[IRISES];
	return N_OK;
}

N_API int NTemplateCheck(const void *buffer, size_t bufferSize)
{
	int result = ParseNTemplate(buffer, bufferSize, 0, NULL, NULL, NULL, NULL);
	return result < 0 ? result : N_OK;
}

N_API int NTemplateCreate(NTemplateRec **phTemplate)
{
	if (!phTemplate) return N_E_ARGUMENT_NULL;
	if (!(*phTemplate = calloc(1, sizeof(NTemplateRec)))) return N_E_OUT_OF_MEMORY;
	(*phTemplate)->tag = TAG_NT;
	return N_OK;
}

N_API int NTemplateCreateFromMemory(const void *buffer, size_t bufferSize, uint32_t flags, NTemplateInfoRec *pInfo, NTemplateRec **phTemplate)
{
	int result;
	if (!phTemplate) return N_E_ARGUMENT_NULL;
	*phTemplate = NULL;
	result = ParseNTemplate(buffer, bufferSize, flags, phTemplate, pInfo, NULL, NULL);
	return result < 0 ? result : N_OK;
}

N_API void NTemplateFree(NTemplateRec *hTemplate)
{
	if (hTemplate && hTemplate->tag == TAG_NT) FreeNTemplate(hTemplate);
}

N_API int NTemplateClone(NTemplateRec *hTemplate, NTemplateRec **phClone)
{
	size_t size;
	uint8_t *buffer;
	int result;
	CHECK_OBJECT(hTemplate, TAG_NT);
	if (!phClone) return N_E_ARGUMENT_NULL;
	if (!(buffer = malloc(size = NTemplateSize(hTemplate)))) return N_E_OUT_OF_MEMORY;
	WriteNTemplate(hTemplate, buffer);
	result = ParseNTemplate(buffer, size, 0, phClone, NULL, NULL, NULL);
	free(buffer);
	return result < 0 ? result : N_OK;
}

N_API int NTemplateGetSize(NTemplateRec *hTemplate, uint32_t flags, size_t *pSize)
{
	CHECK_OBJECT(hTemplate, TAG_NT);
	return Save(NTemplateSize(hTemplate), WriteNTemplateObject, hTemplate, NULL, 0, pSize);
}

N_API int NTemplateSaveToMemory(NTemplateRec *hTemplate, void *buffer, size_t bufferSize, uint32_t flags, size_t *pSize)
{
	CHECK_OBJECT(hTemplate, TAG_NT);
	return Save(NTemplateSize(hTemplate), WriteNTemplateObject, hTemplate, buffer, bufferSize, pSize);
}

N_API void NTemplateInfoDispose(NTemplateInfoRec *pInfo)
{
	if (pInfo) DisposeNTemplateInfo(pInfo);
}

N_API int NTemplateClear(NTemplateRec *hTemplate)
{
	int i;
	CHECK_OBJECT(hTemplate, TAG_NT);
	for (i = 0; i < PART_COUNT; i++)
	{
		FreeTemplate(hTemplate->parts[i]);
		hTemplate->parts[i] = NULL;
	}
	return N_OK;
}

/* Puts template t (NULL: out of memory) as part i of hTemplate, which has no such part yet. */
static int SetPart(NTemplateRec *hTemplate, int i, TemplateRec *t, TemplateRec **phPart)
{
	if (!t) return N_E_OUT_OF_MEMORY;
	*phPart = hTemplate->parts[i] = t;
	return N_OK;
}

#define PART_API(Name, i) \
	N_API int NTemplateGet##Name(NTemplateRec *hTemplate, TemplateRec **phPart) \
	{ \
		CHECK_OBJECT(hTemplate, TAG_NT); \
		if (!phPart) return N_E_ARGUMENT_NULL; \
		*phPart = hTemplate->parts[i]; \
		return N_OK; \
	} \
	N_API int NTemplateAdd##Name(NTemplateRec *hTemplate, TemplateRec **phPart) \
	{ \
		TemplateRec *t; \
		CHECK_OBJECT(hTemplate, TAG_NT); \
		if (!phPart) return N_E_ARGUMENT_NULL; \
		if (hTemplate->parts[i]) return N_E_INVALID_OPERATION; \
		if ((t = calloc(1, sizeof(TemplateRec)))) t->tag = PartTags[i]; \
		return SetPart(hTemplate, i, t, phPart); \
	} \
	N_API int NTemplateAdd##Name##FromMemory(NTemplateRec *hTemplate, const void *buffer, size_t bufferSize, uint32_t flags, TemplateRec **phPart) \
	{ \
		TemplateRec *t = NULL; \
		int result; \
		CHECK_OBJECT(hTemplate, TAG_NT); \
		if (!phPart) return N_E_ARGUMENT_NULL; \
		if (hTemplate->parts[i]) return N_E_INVALID_OPERATION; \
		if ((result = ParseTemplate(PartTags[i], buffer, bufferSize, flags, &t, NULL, NULL, NULL)) < 0) return result; \
		return SetPart(hTemplate, i, t, phPart); \
	} \
	N_API int NTemplateAdd##Name##Copy(NTemplateRec *hTemplate, TemplateRec *hSrcPart, TemplateRec **phPart) \
	{ \
		TemplateRec *t = NULL; \
		int result; \
		CHECK_OBJECT(hTemplate, TAG_NT); \
		CHECK_OBJECT(hSrcPart, PartTags[i]); \
		if (!phPart) return N_E_ARGUMENT_NULL; \
		if (hTemplate->parts[i]) return N_E_INVALID_OPERATION; \
		if ((result = CopyTemplate(hSrcPart, &t)) < 0) return result; \
		return SetPart(hTemplate, i, t, phPart); \
	} \
	N_API int NTemplateRemove##Name(NTemplateRec *hTemplate) \
	{ \
		CHECK_OBJECT(hTemplate, TAG_NT); \
		FreeTemplate(hTemplate->parts[i]); \
		hTemplate->parts[i] = NULL; \
		return N_OK; \
	}

PART_API(Fingers, FINGERS)
PART_API(Faces, FACES)
PART_API(Irises, IRISES)
