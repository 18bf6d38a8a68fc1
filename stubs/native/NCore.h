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

#endif
