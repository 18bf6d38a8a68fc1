/*
 * CameraMan.c - stand-in for the native camera library CameraMan.dll that 008_NeurotecCameras
 * (CameraMan, Camera) wraps; built into libCameraMan.so (DllImport("CameraMan.dll") under Mono),
 * linked with libNImages.so, whose images it returns as frames.
 * Plain C written from the callers. There are no devices here: the library offers two virtual
 * cameras whose frames are computed, never stored. A frame is an RGB image of the camera's video
 * format: eight color bars that move by one step on every frame (camera 1 vertical bars moving
 * right, camera 2 horizontal bars moving down), darkening towards the far edge, mirrored as the
 * camera's MirrorHorizontal/MirrorVertical parameters say.
 */
#include <stdlib.h>
#include <string.h>
#include "NImages.h"

#define CAMERA_COUNT 2
#define PARAMETER_MIRROR_HORIZONTAL 10200
#define PARAMETER_MIRROR_VERTICAL 10201
#define PARAMETER_AUTOMATIC_SETTINGS 10301

/* CameraVideoFormat of the wrapper: two ints and a float. */
typedef struct
{
	int32_t FrameWidth;
	int32_t FrameHeight;
	float FrameRate;
} CameraVideoFormat;

static const CameraVideoFormat videoFormats[] = { { 640, 480, 30 }, { 320, 240, 30 }, { 160, 120, 15 } };
#define VIDEO_FORMAT_COUNT ((int)(sizeof(videoFormats) / sizeof(videoFormats[0])))

typedef struct CameraRec_
{
	int index;
	CameraVideoFormat videoFormat;
	int capturing;
	uint32_t frame;
	int32_t mirrorHorizontal, mirrorVertical, automaticSettings;
} CameraRec, *HCamera;

static CameraRec cameras[CAMERA_COUNT];
static int initCount;

N_API int CameraManGetInfo(NLibraryInfoRec *pValue)
{
	if (!pValue) return N_E_ARGUMENT_NULL;
	pValue->MajorVersion = 1;
	pValue->MinorVersion = 0;
	return N_OK;
}

N_API int CameraManInitialize(void)
{
	int i;
	if (initCount++ == 0)
	{
		for (i = 0; i < CAMERA_COUNT; i++)
		{
			memset(&cameras[i], 0, sizeof(CameraRec));
			cameras[i].index = i;
			cameras[i].videoFormat = videoFormats[0];
			cameras[i].automaticSettings = 1;
		}
	}
	return N_OK;
}

N_API void CameraManUninitialize(void)
{
	int i;
	if (initCount > 0 && --initCount == 0)
		for (i = 0; i < CAMERA_COUNT; i++) cameras[i].capturing = 0;
}

N_API int CameraManGetCameraCount(int32_t *pValue)
{
	if (!pValue) return N_E_ARGUMENT_NULL;
	if (!initCount) return N_E_INVALID_OPERATION;
	*pValue = CAMERA_COUNT;
	return N_OK;
}

N_API int CameraManGetCamera(int32_t index, HCamera *pValue)
{
	if (!pValue) return N_E_ARGUMENT_NULL;
	if (!initCount) return N_E_INVALID_OPERATION;
	if (index < 0 || index >= CAMERA_COUNT) return N_E_ARGUMENT_OUT_OF_RANGE;
	*pValue = &cameras[index];
	return N_OK;
}

/* The camera's id, "Virtual Camera <n>", as UTF-16 into value (if not NULL); returns its length
   with the terminating zero. */
N_API int CameraGetID(HCamera hCamera, NWChar *value)
{
	const char *prefix = "Virtual Camera ";
	int i, n = (int)strlen(prefix);
	if (!hCamera) return N_E_ARGUMENT_NULL;
	if (value)
	{
		for (i = 0; i < n; i++) value[i] = (NWChar)prefix[i];
		value[n] = (NWChar)('1' + hCamera->index);
		value[n + 1] = 0;
	}
	return n + 2;
}

N_API int CameraManGetCameraByID(const NWChar *id, HCamera *pValue)
{
	NWChar buffer[32];
	int i, j;
	if (!id || !pValue) return N_E_ARGUMENT_NULL;
	if (!initCount) return N_E_INVALID_OPERATION;
	for (i = 0; i < CAMERA_COUNT; i++)
	{
		CameraGetID(&cameras[i], buffer);
		for (j = 0; buffer[j] && buffer[j] == id[j]; j++)
			;
		if (buffer[j] == id[j])
		{
			*pValue = &cameras[i];
			return N_OK;
		}
	}
	return N_E_ARGUMENT;
}

static int32_t *Parameter(HCamera hCamera, uint32_t parameterId)
{
	switch (parameterId)
	{
	case PARAMETER_MIRROR_HORIZONTAL: return &hCamera->mirrorHorizontal;
	case PARAMETER_MIRROR_VERTICAL: return &hCamera->mirrorVertical;
	case PARAMETER_AUTOMATIC_SETTINGS: return &hCamera->automaticSettings;
	default: return NULL;
	}
}

/* All the camera's parameters are booleans; a NULL pValue asks for the type. */
N_API int CameraGetParameter(HCamera hCamera, uint32_t parameterId, void *pValue)
{
	int32_t *parameter;
	if (!hCamera) return N_E_ARGUMENT_NULL;
	if (!(parameter = Parameter(hCamera, parameterId))) return N_E_ARGUMENT;
	if (!pValue) return N_TYPE_BOOLEAN;
	*(int32_t *)pValue = *parameter;
	return N_OK;
}

N_API int CameraSetParameter(HCamera hCamera, uint32_t parameterId, const void *pValue)
{
	int32_t *parameter;
	if (!hCamera || !pValue) return N_E_ARGUMENT_NULL;
	if (!(parameter = Parameter(hCamera, parameterId))) return N_E_ARGUMENT;
	*parameter = *(const int32_t *)pValue != 0;
	return N_OK;
}

/* The formats are returned in a malloc'ed array that the caller frees (NCore.Free). */
N_API int CameraGetAvailableVideoFormats(HCamera hCamera, int32_t *pCount, CameraVideoFormat **pFormats)
{
	if (!hCamera || !pCount || !pFormats) return N_E_ARGUMENT_NULL;
	*pFormats = malloc(sizeof(videoFormats));
	if (!*pFormats) return N_E_OUT_OF_MEMORY;
	memcpy(*pFormats, videoFormats, sizeof(videoFormats));
	*pCount = VIDEO_FORMAT_COUNT;
	return N_OK;
}

N_API int CameraGetVideoFormat(HCamera hCamera, CameraVideoFormat *pValue)
{
	if (!hCamera || !pValue) return N_E_ARGUMENT_NULL;
	*pValue = hCamera->videoFormat;
	return N_OK;
}

/* Only one of the available formats, and not while capturing. */
N_API int CameraSetVideoFormat(HCamera hCamera, const CameraVideoFormat *pValue)
{
	int i;
	if (!hCamera || !pValue) return N_E_ARGUMENT_NULL;
	if (hCamera->capturing) return N_E_INVALID_OPERATION;
	for (i = 0; i < VIDEO_FORMAT_COUNT; i++)
	{
		if (videoFormats[i].FrameWidth == pValue->FrameWidth && videoFormats[i].FrameHeight == pValue->FrameHeight
			&& videoFormats[i].FrameRate == pValue->FrameRate)
		{
			hCamera->videoFormat = videoFormats[i];
			return N_OK;
		}
	}
	return N_E_ARGUMENT;
}

N_API int CameraIsCapturing(HCamera hCamera, NBool *pValue)
{
	if (!hCamera || !pValue) return N_E_ARGUMENT_NULL;
	*pValue = hCamera->capturing;
	return N_OK;
}

N_API int CameraStartCapturing(HCamera hCamera)
{
	if (!hCamera) return N_E_ARGUMENT_NULL;
	if (!initCount) return N_E_INVALID_OPERATION;
	hCamera->capturing = 1;
	return N_OK;
}

N_API int CameraStopCapturing(HCamera hCamera)
{
	if (!hCamera) return N_E_ARGUMENT_NULL;
	hCamera->capturing = 0;
	return N_OK;
}

/* Computes the next frame into a new image that the caller frees (NImageFree). */
N_API int CameraGetCurrentFrame(HCamera hCamera, HNImage *phImage)
{
	static const uint8_t bars[8][3] = { { 255, 255, 255 }, { 255, 255, 0 }, { 0, 255, 255 }, { 0, 255, 0 },
		{ 255, 0, 255 }, { 255, 0, 0 }, { 0, 0, 255 }, { 0, 0, 0 } };
	uint32_t width, height, x, y;
	size_t stride;
	uint8_t *pixels;
	int result;
	if (!hCamera || !phImage) return N_E_ARGUMENT_NULL;
	if (!hCamera->capturing) return N_E_INVALID_OPERATION;
	width = (uint32_t)hCamera->videoFormat.FrameWidth;
	height = (uint32_t)hCamera->videoFormat.FrameHeight;
	result = NImageCreate((NPixelFormat){ NPF_RGB }, width, height, 0, 96, 96, phImage);
	if (result < 0) return result;
	NImageGetStride(*phImage, &stride);
	NImageGetPixels(*phImage, (void **)&pixels);
	for (y = 0; y < height; y++)
		for (x = 0; x < width; x++)
		{
			uint32_t vx = hCamera->mirrorHorizontal ? width - 1 - x : x;
			uint32_t vy = hCamera->mirrorVertical ? height - 1 - y : y;
			uint32_t along = hCamera->index == 0 ? vx : vy, across = hCamera->index == 0 ? vy : vx;
			uint32_t length = hCamera->index == 0 ? width : height, depth = hCamera->index == 0 ? height : width;
			uint32_t step = length / 32 ? length / 32 : 1;
			const uint8_t *bar = bars[((along + length - (hCamera->frame * step) % length) % length) * 8 / length];
			uint8_t *pixel = pixels + y * stride + 3 * (size_t)x;
			int i;
			for (i = 0; i < 3; i++) pixel[i] = (uint8_t)(bar[i] * (2 * depth - across) / (2 * depth));
		}
	hCamera->frame++;
	return N_OK;
}
