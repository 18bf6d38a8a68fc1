/*
 * NImages.h - interface of the stand-in for the native image library NImages.dll (see NImages.c),
 * for other stand-ins that make or read images (CameraMan.c, later the face extractor).
 */
#ifndef STUB_NIMAGES_H
#define STUB_NIMAGES_H

#include "NCore.h"

/* NPixelFormat: byte 0 bits per pixel, byte 1 channel count, byte 2 flags (1 = indexed). */
typedef struct { uint32_t Value; } NPixelFormat;
#define NPF_MONOCHROME 0x0101u /* 1 bit a pixel, first pixel in the high bit, 1 = white */
#define NPF_GRAYSCALE 0x0108u  /* 8 bits a pixel, 0 = black */
#define NPF_RGB 0x0318u        /* red, green, blue bytes */

typedef struct NImageRec_ *HNImage;

N_API int NImageCreate(NPixelFormat pixelFormat, uint32_t width, uint32_t height, size_t stride,
	float horzResolution, float vertResolution, HNImage *phImage);
N_API void NImageFree(HNImage hImage);
N_API int NImageGetPixelFormat(HNImage hImage, NPixelFormat *pValue);
N_API int NImageGetWidth(HNImage hImage, uint32_t *pValue);
N_API int NImageGetHeight(HNImage hImage, uint32_t *pValue);
N_API int NImageGetStride(HNImage hImage, size_t *pValue);
N_API int NImageGetPixels(HNImage hImage, void **pValue);

#endif
