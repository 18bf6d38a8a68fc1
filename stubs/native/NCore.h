/*
 * NCore.h - shared by the native stand-ins under stubs/native (libNImages.so, libCameraMan.so, ...).
 * Stands in for the common part of the biometrics vendor's native libraries as the C# wrappers
 * (namespace Neurotec, NeurotecCore/) see it: result codes, parameter type codes, the stream
 * block that NStream hands to native code, and the library info block.
 */
#ifndef STUB_NCORE_H
#define STUB_NCORE_H

#include <stddef.h>
#include <stdint.h>
#include <string.h>

#define N_API __attribute__((visibility("default")))

/* Result codes: zero or positive is success (often a length or a count); the same as NResult. */
#define N_OK 0
#define N_E_FAILED (-1)
#define N_E_OUT_OF_MEMORY (-2)
#define N_E_ARGUMENT_NULL (-3)
#define N_E_ARGUMENT (-4)
#define N_E_ARGUMENT_OUT_OF_RANGE (-5)
#define N_E_INVALID_OPERATION (-6)
#define N_E_NOT_SUPPORTED (-7)
#define N_E_IO (-8)
#define N_E_FORMAT (-9)

/* Parameter type codes, returned by a Get...Parameter call with a null value pointer (NParameters).
   Values are stored in the buffer as uint8, int32, uint32, double and int32 (0/1). */
#define N_TYPE_BYTE 1
#define N_TYPE_INT32 2
#define N_TYPE_UINT32 3
#define N_TYPE_DOUBLE 4
#define N_TYPE_BOOLEAN 5

/* NStream's handle: callbacks into the managed stream (cdecl). */
typedef struct
{
	int (*Read)(void *buffer, int count);        /* bytes read, 0 at the end, or a negative code */
	int (*Write)(const void *buffer, int count); /* N_OK or a negative code */
} NStreamRec;

/* NLibraryInfo, filled in place by the Get...Info calls. */
typedef struct
{
	int32_t MajorVersion;
	int32_t MinorVersion;
} NLibraryInfoRec;

/* P/Invoke passes strings of CharSet.Unicode as UTF-16 and bool as a 32-bit int. */
typedef uint16_t NWChar;
typedef int32_t NBool;

/* A parameter of a stand-in: id, type code, range and default. Every type's value fits a double,
   which is how the stand-ins keep it. */
typedef struct
{
	uint32_t Id;
	int Type;
	double Min, Max, Default;
} NParamDef;

/* The index of the parameter with that id among count definitions, or -1. */
static inline int NParamFind(const NParamDef *defs, int count, uint32_t id)
{
	int i;
	for (i = 0; i < count; i++) if (defs[i].Id == id) return i;
	return -1;
}

/* A Get...Parameter call: the type code when pValue is null, else the value stored in its type. */
static inline int NParamGet(const NParamDef *def, double value, void *pValue)
{
	int32_t i = (int32_t)value;
	uint32_t u = (uint32_t)value;
	uint8_t b = (uint8_t)value;
	if (!pValue) return def->Type;
	switch (def->Type)
	{
	case N_TYPE_BYTE: memcpy(pValue, &b, 1); break;
	case N_TYPE_UINT32: memcpy(pValue, &u, 4); break;
	case N_TYPE_DOUBLE: memcpy(pValue, &value, 8); break;
	default: memcpy(pValue, &i, 4); break;
	}
	return N_OK;
}

/* A Set...Parameter call: reads the value in its type and stores it if it is in range. */
static inline int NParamSet(const NParamDef *def, const void *pValue, double *pTarget)
{
	int32_t i;
	uint32_t u;
	uint8_t b;
	double value;
	if (!pValue) return N_E_ARGUMENT_NULL;
	switch (def->Type)
	{
	case N_TYPE_BYTE: memcpy(&b, pValue, 1); value = b; break;
	case N_TYPE_UINT32: memcpy(&u, pValue, 4); value = u; break;
	case N_TYPE_DOUBLE: memcpy(&value, pValue, 8); break;
	case N_TYPE_BOOLEAN: memcpy(&i, pValue, 4); value = i != 0; break;
	default: memcpy(&i, pValue, 4); value = i; break;
	}
	if (!(value >= def->Min && value <= def->Max)) return N_E_ARGUMENT_OUT_OF_RANGE;
	*pTarget = value;
	return N_OK;
}

#endif
