/*
 * NImages.c - stand-in for the native image library NImages.dll that 009_NeurotecImages (NImage)
 * wraps; built into libNImages.so, which Mono loads for DllImport("NImages.dll").
 * Plain C written from the callers: an image is a block of pixel rows in one of three formats
 * (monochrome, grayscale, RGB; see NImages.h). Every operation is done on the pixels: conversion
 * between formats, copy, crop, flips, rotation, and wrappers that share another buffer's pixels.
 * Files: the Netpbm formats (.pbm, .pgm, .ppm, .pnm) are read and written here; the managed side
 * handles BMP, PNG, JPEG, GIF and TIFF through System.Drawing.
 */
#include <stdio.h>
#include <stdlib.h>
#include <string.h>
#include <strings.h>
#include <ctype.h>
#include "NImages.h"

typedef struct NImageRec_
{
	uint32_t format;
	uint32_t width, height;
	size_t stride;
	float horzResolution, vertResolution;
	uint8_t *pixels;
	int ownsPixels;
	size_t capacity; /* bytes of a buffer that is this image's alone; 0 for a view of a part */
} NImageRec;

static int BitsPerPixel(uint32_t format)
{
	return (format == NPF_MONOCHROME || format == NPF_GRAYSCALE || format == NPF_RGB) ? (int)(format & 0xFF) : 0;
}

static size_t MinStride(uint32_t format, uint32_t width)
{
	return ((size_t)width * BitsPerPixel(format) + 7) / 8;
}

/* Makes an image; pixels NULL allocates zeroed pixels that the image owns. */
static int NewImage(uint32_t format, uint32_t width, uint32_t height, size_t stride, float horzResolution,
	float vertResolution, uint8_t *pixels, int ownsPixels, HNImage *phImage)
{
	NImageRec *image;
	size_t capacity = 0;
	if (!phImage) return N_E_ARGUMENT_NULL;
	*phImage = NULL;
	if (!BitsPerPixel(format)) return N_E_NOT_SUPPORTED;
	if (stride == 0) stride = MinStride(format, width);
	if (stride < MinStride(format, width)) return N_E_ARGUMENT;
	image = calloc(1, sizeof(NImageRec));
	if (!image) return N_E_OUT_OF_MEMORY;
	if (!pixels)
	{
		/* room for the transpose too, so that FlipDiagonally can work in place */
		size_t transposed = MinStride(format, height) * width;
		capacity = (size_t)height * stride;
		if (capacity < transposed) capacity = transposed;
		pixels = calloc(capacity ? capacity : 1, 1);
		ownsPixels = 1;
		if (!pixels)
		{
			free(image);
			return N_E_OUT_OF_MEMORY;
		}
	}
	image->format = format;
	image->width = width;
	image->height = height;
	image->stride = stride;
	image->horzResolution = horzResolution;
	image->vertResolution = vertResolution;
	image->pixels = pixels;
	image->ownsPixels = ownsPixels;
	image->capacity = capacity;
	*phImage = image;
	return N_OK;
}

static uint8_t *Row(const NImageRec *image, uint32_t y)
{
	return image->pixels + (size_t)y * image->stride;
}

static void GetRgb(const NImageRec *image, uint32_t x, uint32_t y, uint8_t rgb[3])
{
	const uint8_t *row = Row(image, y);
	switch (image->format)
	{
	case NPF_MONOCHROME:
		rgb[0] = rgb[1] = rgb[2] = ((row[x >> 3] >> (7 - (x & 7))) & 1) ? 255 : 0;
		break;
	case NPF_GRAYSCALE:
		rgb[0] = rgb[1] = rgb[2] = row[x];
		break;
	default:
		memcpy(rgb, row + 3 * (size_t)x, 3);
		break;
	}
}

static void SetRgb(NImageRec *image, uint32_t x, uint32_t y, const uint8_t rgb[3])
{
	uint8_t *row = Row(image, y);
	uint8_t gray = (uint8_t)((299 * rgb[0] + 587 * rgb[1] + 114 * rgb[2] + 500) / 1000);
	switch (image->format)
	{
	case NPF_MONOCHROME:
		if (gray >= 128) row[x >> 3] |= (uint8_t)(0x80 >> (x & 7));
		else row[x >> 3] &= (uint8_t)~(0x80 >> (x & 7));
		break;
	case NPF_GRAYSCALE:
		row[x] = gray;
		break;
	default:
		memcpy(row + 3 * (size_t)x, rgb, 3);
		break;
	}
}

static int InImage(const NImageRec *image, uint32_t left, uint32_t top, uint32_t width, uint32_t height)
{
	return (uint64_t)left + width <= image->width && (uint64_t)top + height <= image->height;
}

/* Copies a rectangle pixel by pixel, converting between the two images' formats. */
static void CopyRect(const NImageRec *src, uint32_t left, uint32_t top, uint32_t width, uint32_t height,
	NImageRec *dst, uint32_t dstLeft, uint32_t dstTop)
{
	uint32_t x, y;
	uint8_t rgb[3];
	for (y = 0; y < height; y++)
		for (x = 0; x < width; x++)
		{
			GetRgb(src, left + x, top + y, rgb);
			SetRgb(dst, dstLeft + x, dstTop + y, rgb);
		}
}

static int FromImagePart(NPixelFormat pixelFormat, size_t stride, float horzResolution, float vertResolution,
	HNImage hSrcImage, uint32_t left, uint32_t top, uint32_t width, uint32_t height, HNImage *phImage)
{
	int result;
	if (!hSrcImage) return N_E_ARGUMENT_NULL;
	if (!InImage(hSrcImage, left, top, width, height)) return N_E_ARGUMENT_OUT_OF_RANGE;
	result = NewImage(pixelFormat.Value, width, height, stride, horzResolution, vertResolution, NULL, 1, phImage);
	if (result >= 0) CopyRect(hSrcImage, left, top, width, height, *phImage, 0, 0);
	return result;
}

/* A view of the part of a pixel buffer that starts at (left, top); the buffer stays the caller's. */
static int WrapperForPart(uint32_t format, uint32_t width, uint32_t height, size_t stride, float horzResolution,
	float vertResolution, uint8_t *pixels, uint32_t left, uint32_t top, HNImage *phImage)
{
	if (!pixels) return N_E_ARGUMENT_NULL;
	if (left > width || top > height) return N_E_ARGUMENT_OUT_OF_RANGE;
	if (((size_t)left * BitsPerPixel(format)) % 8 != 0) return N_E_ARGUMENT;
	if (stride == 0) stride = MinStride(format, width);
	return NewImage(format, width - left, height - top, stride, horzResolution, vertResolution,
		pixels + (size_t)top * stride + (size_t)left * BitsPerPixel(format) / 8, 0, phImage);
}

N_API int NImageCreate(NPixelFormat pixelFormat, uint32_t width, uint32_t height, size_t stride,
	float horzResolution, float vertResolution, HNImage *phImage)
{
	return NewImage(pixelFormat.Value, width, height, stride, horzResolution, vertResolution, NULL, 1, phImage);
}

N_API int NImageCreateWrapper(NPixelFormat pixelFormat, uint32_t width, uint32_t height, size_t stride,
	float horzResolution, float vertResolution, void *pixels, NBool ownsPixels, HNImage *phImage)
{
	int result;
	if (!pixels) return N_E_ARGUMENT_NULL;
	result = NewImage(pixelFormat.Value, width, height, stride, horzResolution, vertResolution, pixels, ownsPixels != 0, phImage);
	if (result >= 0) (*phImage)->capacity = (*phImage)->stride * height;
	return result;
}

N_API int NImageCreateWrapperForPart(NPixelFormat pixelFormat, uint32_t width, uint32_t height, size_t stride,
	float horzResolution, float vertResolution, void *pixels, uint32_t left, uint32_t top, HNImage *phImage)
{
	return WrapperForPart(pixelFormat.Value, width, height, stride, horzResolution, vertResolution, pixels, left, top, phImage);
}

N_API int NImageCreateWrapperForImagePartEx(HNImage hSrcImage, uint32_t left, uint32_t top, uint32_t width,
	uint32_t height, float horzResolution, float vertResolution, HNImage *phImage)
{
	int result;
	if (!hSrcImage) return N_E_ARGUMENT_NULL;
	if (!InImage(hSrcImage, left, top, width, height)) return N_E_ARGUMENT_OUT_OF_RANGE;
	result = WrapperForPart(hSrcImage->format, hSrcImage->width, hSrcImage->height, hSrcImage->stride,
		horzResolution, vertResolution, hSrcImage->pixels, left, top, phImage);
	if (result >= 0)
	{
		(*phImage)->width = width;
		(*phImage)->height = height;
	}
	return result;
}

N_API int NImageCreateWrapperForImagePart(HNImage hSrcImage, uint32_t left, uint32_t top, uint32_t width,
	uint32_t height, HNImage *phImage)
{
	if (!hSrcImage) return N_E_ARGUMENT_NULL;
	return NImageCreateWrapperForImagePartEx(hSrcImage, left, top, width, height,
		hSrcImage->horzResolution, hSrcImage->vertResolution, phImage);
}

N_API int NImageCreateFromDataPart(NPixelFormat pixelFormat, uint32_t width, uint32_t height, size_t stride,
	float horzResolution, float vertResolution, size_t srcStride, void *srcPixels, uint32_t left, uint32_t top,
	HNImage *phImage)
{
	HNImage source;
	int result = WrapperForPart(pixelFormat.Value, width, height, srcStride, horzResolution, vertResolution,
		srcPixels, left, top, &source);
	if (result < 0) return result;
	result = FromImagePart(pixelFormat, stride, horzResolution, vertResolution, source, 0, 0,
		source->width, source->height, phImage);
	NImageFree(source);
	return result;
}

N_API int NImageCreateFromData(NPixelFormat pixelFormat, uint32_t width, uint32_t height, size_t stride,
	float horzResolution, float vertResolution, size_t srcStride, void *srcPixels, HNImage *phImage)
{
	return NImageCreateFromDataPart(pixelFormat, width, height, stride, horzResolution, vertResolution,
		srcStride, srcPixels, 0, 0, phImage);
}

N_API int NImageCreateFromImagePartEx(NPixelFormat pixelFormat, size_t stride, float horzResolution,
	float vertResolution, HNImage hSrcImage, uint32_t left, uint32_t top, uint32_t width, uint32_t height,
	HNImage *phImage)
{
	return FromImagePart(pixelFormat, stride, horzResolution, vertResolution, hSrcImage, left, top, width, height, phImage);
}

N_API int NImageCreateFromImagePart(NPixelFormat pixelFormat, size_t stride, HNImage hSrcImage, uint32_t left,
	uint32_t top, uint32_t width, uint32_t height, HNImage *phImage)
{
	if (!hSrcImage) return N_E_ARGUMENT_NULL;
	return FromImagePart(pixelFormat, stride, hSrcImage->horzResolution, hSrcImage->vertResolution,
		hSrcImage, left, top, width, height, phImage);
}

N_API int NImageCreateFromImageEx(NPixelFormat pixelFormat, size_t stride, float horzResolution,
	float vertResolution, HNImage hSrcImage, HNImage *phImage)
{
	if (!hSrcImage) return N_E_ARGUMENT_NULL;
	return FromImagePart(pixelFormat, stride, horzResolution, vertResolution, hSrcImage, 0, 0,
		hSrcImage->width, hSrcImage->height, phImage);
}

N_API int NImageCreateFromImage(NPixelFormat pixelFormat, size_t stride, HNImage hSrcImage, HNImage *phImage)
{
	if (!hSrcImage) return N_E_ARGUMENT_NULL;
	return NImageCreateFromImageEx(pixelFormat, stride, hSrcImage->horzResolution, hSrcImage->vertResolution,
		hSrcImage, phImage);
}

N_API int NImageClone(HNImage hImage, HNImage *phClonedImage)
{
	if (!hImage) return N_E_ARGUMENT_NULL;
	return NImageCreateFromImage((NPixelFormat){ hImage->format }, hImage->stride, hImage, phClonedImage);
}

N_API int NImageCrop(HNImage hImage, uint32_t left, uint32_t top, uint32_t width, uint32_t height, HNImage *phResultImage)
{
	if (!hImage) return N_E_ARGUMENT_NULL;
	return NImageCreateFromImagePart((NPixelFormat){ hImage->format }, 0, hImage, left, top, width, height, phResultImage);
}

N_API int NImageCopy(HNImage hSrcImage, uint32_t left, uint32_t top, uint32_t width, uint32_t height,
	HNImage hDstImage, uint32_t dstLeft, uint32_t dstTop)
{
	if (!hSrcImage || !hDstImage) return N_E_ARGUMENT_NULL;
	if (!InImage(hSrcImage, left, top, width, height) || !InImage(hDstImage, dstLeft, dstTop, width, height))
		return N_E_ARGUMENT_OUT_OF_RANGE;
	CopyRect(hSrcImage, left, top, width, height, hDstImage, dstLeft, dstTop);
	return N_OK;
}

N_API void NImageFree(HNImage hImage)
{
	if (!hImage) return;
	if (hImage->ownsPixels) free(hImage->pixels);
	free(hImage);
}

/* rotateFlipType as System.Drawing.RotateFlipType: bits 0-1 clockwise quarter turns, bit 2 then a
   horizontal flip. Returns a new image. */
N_API int NImageRotateFlip(HNImage hImage, int32_t rotateFlipType, HNImage *phResultImage)
{
	uint32_t turns = (uint32_t)rotateFlipType & 3, x, y, sw, sh, dw, dh;
	int result;
	uint8_t rgb[3];
	if (!hImage) return N_E_ARGUMENT_NULL;
	if (rotateFlipType < 0 || rotateFlipType > 7) return N_E_ARGUMENT_OUT_OF_RANGE;
	sw = hImage->width;
	sh = hImage->height;
	dw = (turns & 1) ? sh : sw;
	dh = (turns & 1) ? sw : sh;
	result = NewImage(hImage->format, dw, dh, 0, hImage->horzResolution, hImage->vertResolution, NULL, 1, phResultImage);
	if (result < 0) return result;
	for (y = 0; y < dh; y++)
		for (x = 0; x < dw; x++)
		{
			uint32_t rx = (rotateFlipType & 4) ? dw - 1 - x : x, sx, sy;
			switch (turns)
			{
			case 0: sx = rx; sy = y; break;
			case 1: sx = y; sy = sh - 1 - rx; break;
			case 2: sx = sw - 1 - rx; sy = sh - 1 - y; break;
			default: sx = sw - 1 - y; sy = rx; break;
			}
			GetRgb(hImage, sx, sy, rgb);
			SetRgb(*phResultImage, x, y, rgb);
		}
	return N_OK;
}

/* The flips change the image's pixels in place. A diagonal flip of an image that is not square
   changes its shape and row length, so it needs a buffer of its own that holds the result. */
static int FlipInPlace(HNImage hImage, int32_t rotateFlipType)
{
	HNImage flipped;
	int result;
	if (!hImage) return N_E_ARGUMENT_NULL;
	if (hImage->width != hImage->height && (rotateFlipType & 1)
		&& MinStride(hImage->format, hImage->height) * hImage->width > hImage->capacity)
		return N_E_INVALID_OPERATION;
	result = NImageRotateFlip(hImage, rotateFlipType, &flipped);
	if (result < 0) return result;
	if (flipped->width != hImage->width)
	{
		hImage->width = flipped->width;
		hImage->height = flipped->height;
		hImage->stride = flipped->stride;
	}
	CopyRect(flipped, 0, 0, flipped->width, flipped->height, hImage, 0, 0);
	NImageFree(flipped);
	return N_OK;
}

N_API int NImageFlipHorizontally(HNImage hImage)
{
	return FlipInPlace(hImage, 4); /* RotateNoneFlipX */
}

N_API int NImageFlipVertically(HNImage hImage)
{
	return FlipInPlace(hImage, 6); /* Rotate180FlipX */
}

N_API int NImageFlipDiagonally(HNImage hImage)
{
	return FlipInPlace(hImage, 5); /* Rotate90FlipX: the transpose, (x, y) -> (y, x) */
}

N_API int NImageGetPixelFormat(HNImage hImage, NPixelFormat *pValue)
{
	if (!hImage || !pValue) return N_E_ARGUMENT_NULL;
	pValue->Value = hImage->format;
	return N_OK;
}

N_API int NImageGetWidth(HNImage hImage, uint32_t *pValue)
{
	if (!hImage || !pValue) return N_E_ARGUMENT_NULL;
	*pValue = hImage->width;
	return N_OK;
}

N_API int NImageGetHeight(HNImage hImage, uint32_t *pValue)
{
	if (!hImage || !pValue) return N_E_ARGUMENT_NULL;
	*pValue = hImage->height;
	return N_OK;
}

N_API int NImageGetStride(HNImage hImage, size_t *pValue)
{
	if (!hImage || !pValue) return N_E_ARGUMENT_NULL;
	*pValue = hImage->stride;
	return N_OK;
}

N_API int NImageGetSize(HNImage hImage, size_t *pValue)
{
	if (!hImage || !pValue) return N_E_ARGUMENT_NULL;
	*pValue = hImage->stride * hImage->height;
	return N_OK;
}

N_API int NImageGetHorzResolution(HNImage hImage, float *pValue)
{
	if (!hImage || !pValue) return N_E_ARGUMENT_NULL;
	*pValue = hImage->horzResolution;
	return N_OK;
}

N_API int NImageGetVertResolution(HNImage hImage, float *pValue)
{
	if (!hImage || !pValue) return N_E_ARGUMENT_NULL;
	*pValue = hImage->vertResolution;
	return N_OK;
}

N_API int NImageGetPixels(HNImage hImage, void **pValue)
{
	if (!hImage || !pValue) return N_E_ARGUMENT_NULL;
	*pValue = hImage->pixels;
	return N_OK;
}

/* ---- Netpbm files: P4 (monochrome, 1 = black in the file), P5 (grayscale), P6 (RGB) ---- */

/* The UTF-16 file name as UTF-8, in a buffer the caller frees; NULL unless it ends in a Netpbm extension. */
static char *PnmFileName(const NWChar *fileName)
{
	size_t n = 0, i, j = 0;
	char *name, *dot;
	while (fileName[n]) n++;
	name = malloc(3 * n + 1);
	if (!name) return NULL;
	for (i = 0; i < n; i++)
	{
		unsigned c = fileName[i];
		if (c < 0x80)
			name[j++] = (char)c;
		else if (c < 0x800)
		{
			name[j++] = (char)(0xC0 | (c >> 6));
			name[j++] = (char)(0x80 | (c & 0x3F));
		}
		else if (c >= 0xD800 && c < 0xDC00 && i + 1 < n)
		{
			c = 0x10000 + ((c - 0xD800) << 10) + (fileName[++i] - 0xDC00);
			name[j++] = (char)(0xF0 | (c >> 18));
			name[j++] = (char)(0x80 | ((c >> 12) & 0x3F));
			name[j++] = (char)(0x80 | ((c >> 6) & 0x3F));
			name[j++] = (char)(0x80 | (c & 0x3F));
		}
		else
		{
			name[j++] = (char)(0xE0 | (c >> 12));
			name[j++] = (char)(0x80 | ((c >> 6) & 0x3F));
			name[j++] = (char)(0x80 | (c & 0x3F));
		}
	}
	name[j] = 0;
	dot = strrchr(name, '.');
	if (!dot || (strcasecmp(dot, ".pbm") && strcasecmp(dot, ".pgm") && strcasecmp(dot, ".ppm") && strcasecmp(dot, ".pnm")))
	{
		free(name);
		return NULL;
	}
	return name;
}

/* Next header number, skipping white space and # comments; -1 if there is none. */
static long PnmNumber(FILE *f)
{
	int c;
	long value = 0;
	do
	{
		c = fgetc(f);
		if (c == '#')
			while (c != '\n' && c != EOF) c = fgetc(f);
	} while (isspace(c));
	if (!isdigit(c)) return -1;
	while (isdigit(c))
	{
		value = value * 10 + (c - '0');
		if (value > 0xFFFFFF) return -1;
		c = fgetc(f);
	}
	return value;
}

N_API int NImageCreateFromFile(const NWChar *fileName, void *hImageFormat, HNImage *phImage)
{
	char *name;
	FILE *f;
	char magic[2];
	long width, height, maxValue = 1;
	uint32_t format, y;
	int result = N_E_FORMAT;
	if (!fileName || !phImage) return N_E_ARGUMENT_NULL;
	*phImage = NULL;
	if (hImageFormat || !(name = PnmFileName(fileName))) return N_E_NOT_SUPPORTED;
	f = fopen(name, "rb");
	free(name);
	if (!f) return N_E_IO;
	if (fread(magic, 1, 2, f) != 2 || magic[0] != 'P' || magic[1] < '4' || magic[1] > '6') goto done;
	format = magic[1] == '4' ? NPF_MONOCHROME : magic[1] == '5' ? NPF_GRAYSCALE : NPF_RGB;
	width = PnmNumber(f);
	height = PnmNumber(f);
	if (format != NPF_MONOCHROME) maxValue = PnmNumber(f);
	if (width <= 0 || height <= 0 || maxValue != (format == NPF_MONOCHROME ? 1 : 255)) goto done;
	result = NewImage(format, (uint32_t)width, (uint32_t)height, 0, 96, 96, NULL, 1, phImage); /* no resolution in the file: 96 dpi */
	if (result < 0) goto done;
	for (y = 0; y < (uint32_t)height; y++)
	{
		uint8_t *row = Row(*phImage, y);
		size_t i, n = (*phImage)->stride;
		if (fread(row, 1, n, f) != n)
		{
			NImageFree(*phImage);
			*phImage = NULL;
			result = N_E_FORMAT;
			goto done;
		}
		if (format == NPF_MONOCHROME)
		{
			for (i = 0; i < n; i++) row[i] = (uint8_t)~row[i];
			if (width % 8) row[n - 1] &= (uint8_t)(0xFF00 >> (width % 8)); /* padding bits stay 0 */
		}
	}
done:
	fclose(f);
	return result;
}

N_API int NImageSaveToFile(HNImage hImage, const NWChar *fileName, void *hImageFormat)
{
	char *name;
	FILE *f;
	uint32_t y;
	size_t n, i;
	uint8_t *row;
	int result = N_OK;
	if (!hImage || !fileName) return N_E_ARGUMENT_NULL;
	if (hImageFormat || !(name = PnmFileName(fileName))) return N_E_NOT_SUPPORTED;
	f = fopen(name, "wb");
	free(name);
	if (!f) return N_E_IO;
	n = MinStride(hImage->format, hImage->width);
	row = malloc(n ? n : 1);
	if (!row)
	{
		fclose(f);
		return N_E_OUT_OF_MEMORY;
	}
	if (hImage->format == NPF_MONOCHROME) fprintf(f, "P4\n%u %u\n", hImage->width, hImage->height);
	else fprintf(f, "P%c\n%u %u\n255\n", hImage->format == NPF_GRAYSCALE ? '5' : '6', hImage->width, hImage->height);
	for (y = 0; y < hImage->height; y++)
	{
		memcpy(row, Row(hImage, y), n);
		if (hImage->format == NPF_MONOCHROME)
			for (i = 0; i < n; i++) row[i] = (uint8_t)~row[i];
		if (fwrite(row, 1, n, f) != n) result = N_E_IO;
	}
	free(row);
	if (fclose(f) != 0) result = N_E_IO;
	return result;
}
