/* Stand-in for the GDI+ members that Debian's libgdiplus 6.1 lacks or answers differently from
 * Windows GDI+; Mono's System.Drawing reaches it through the dllentry lines that gdiplus-run
 * writes. A 0 DPI answer becomes the screen's 96, and a 1bpp image saved with the TIFF encoder
 * is written with libtiff, one page or, with SaveFlag MultiFrame, SaveAdd and Flush, many.
 * Everything else is handed on to libgdiplus. */
#include <iconv.h>
#include <string.h>
#include <tiffio.h>

typedef int Status;
enum { Ok = 0, Win32Error = 7 };
enum { PixelFormat1bppIndexed = 0x30101, ImageLockModeRead = 1 };
enum { MultiFrame = 18, Flush = 20 };
typedef struct { unsigned Data1; unsigned short Data2, Data3; unsigned char Data4[8]; } Guid;
typedef struct { Guid Guid; unsigned NumberOfValues, Type; void *Value; } EncoderParameter;
typedef struct { unsigned Count; EncoderParameter Parameter[]; } EncoderParameters;
typedef struct { int X, Y, Width, Height; } Rect;
/* libgdiplus fills more than the public fields, so room is left after them. */
typedef struct { unsigned Width, Height; int Stride, PixelFormat; unsigned char *Scan0; char rest[256]; } BitmapData;
typedef struct { unsigned Flags, Count, Entries[256]; } ColorPalette;

static const Guid TiffEncoder = { 0x557cf405, 0x1a04, 0x11d3, { 0x9a, 0x73, 0x00, 0x00, 0xf8, 0x1e, 0xf3, 0x2e } };
static const Guid CompressionParameter = { 0xe09d739d, 0xccd4, 0x44ee, { 0x8e, 0xba, 0x3f, 0xbf, 0x8b, 0xe4, 0xfc, 0x58 } };
static const Guid SaveFlagParameter = { 0x292266fc, 0xac40, 0x47bf, { 0x8c, 0xfc, 0xa8, 0x5b, 0x89, 0xa6, 0x55, 0xde } };

Status GdipGetImageHorizontalResolution(void *image, float *resolution);
Status GdipGetImageVerticalResolution(void *image, float *resolution);
Status GdipGetImageWidth(void *image, unsigned *width);
Status GdipGetImageHeight(void *image, unsigned *height);
Status GdipGetImagePixelFormat(void *image, int *format);
Status GdipGetImagePaletteSize(void *image, int *size);
Status GdipGetImagePalette(void *image, ColorPalette *palette, int size);
Status GdipBitmapLockBits(void *bitmap, const Rect *rect, unsigned flags, int format, BitmapData *data);
Status GdipBitmapUnlockBits(void *bitmap, BitmapData *data);
Status GdipSaveImageToFile(void *image, const unsigned short *file, const Guid *encoder, const EncoderParameters *params);
Status GdipSaveAdd(void *image, const EncoderParameters *params);
Status GdipSaveAddImage(void *image, void *page, const EncoderParameters *params);

/* The file that a MultiFrame save left open, and the image that saved it. */
static TIFF *open_tiff;
static void *open_image;

Status StubGetImageHorizontalResolution(void *image, float *resolution)
{
    Status status = GdipGetImageHorizontalResolution(image, resolution);
    if (status == Ok && *resolution == 0)
        *resolution = 96;
    return status;
}

Status StubGetImageVerticalResolution(void *image, float *resolution)
{
    Status status = GdipGetImageVerticalResolution(image, resolution);
    if (status == Ok && *resolution == 0)
        *resolution = 96;
    return status;
}

/* The value of the parameter named by guid, or fallback when params lacks it. */
static int parameter(const EncoderParameters *params, const Guid *guid, int fallback)
{
    for (unsigned i = 0; params && i < params->Count; i++)
        if (!memcmp(&params->Parameter[i].Guid, guid, sizeof(Guid)))
            return *(int *)params->Parameter[i].Value;
    return fallback;
}

static int compression(const EncoderParameters *params)
{
    switch (parameter(params, &CompressionParameter, 0)) {
    case 2: return COMPRESSION_LZW;
    case 3: return COMPRESSION_CCITTFAX3;
    case 4: return COMPRESSION_CCITTFAX4;
    case 5: return COMPRESSION_CCITTRLE;
    default: return COMPRESSION_NONE;
    }
}

static unsigned brightness(unsigned argb)
{
    return (argb & 0xff) + (argb >> 8 & 0xff) + (argb >> 16 & 0xff);
}

/* Writes a 1bpp image as the next page (directory) of tiff. */
static Status write_page(TIFF *tiff, void *image, const EncoderParameters *params)
{
    unsigned width, height;
    int palette_size;
    float x_dpi, y_dpi;
    ColorPalette palette = { 0, 0 };
    BitmapData data;
    GdipGetImageWidth(image, &width);
    GdipGetImageHeight(image, &height);
    StubGetImageHorizontalResolution(image, &x_dpi);
    StubGetImageVerticalResolution(image, &y_dpi);
    /* libgdiplus takes only the exact size. */
    if (GdipGetImagePaletteSize(image, &palette_size) == Ok && palette_size <= (int)sizeof palette)
        GdipGetImagePalette(image, &palette, palette_size);
    Rect rect = { 0, 0, width, height };
    Status status = GdipBitmapLockBits(image, &rect, ImageLockModeRead, PixelFormat1bppIndexed, &data);
    if (status != Ok)
        return status;
    /* A set bit selects palette entry 1: min-is-white when entry 0 is the brighter one. */
    int white0 = palette.Count >= 2 && brightness(palette.Entries[0]) > brightness(palette.Entries[1]);
    TIFFSetField(tiff, TIFFTAG_SUBFILETYPE, FILETYPE_PAGE);
    TIFFSetField(tiff, TIFFTAG_IMAGEWIDTH, width);
    TIFFSetField(tiff, TIFFTAG_IMAGELENGTH, height);
    TIFFSetField(tiff, TIFFTAG_BITSPERSAMPLE, 1);
    TIFFSetField(tiff, TIFFTAG_SAMPLESPERPIXEL, 1);
    TIFFSetField(tiff, TIFFTAG_COMPRESSION, compression(params));
    TIFFSetField(tiff, TIFFTAG_PHOTOMETRIC, white0 ? PHOTOMETRIC_MINISWHITE : PHOTOMETRIC_MINISBLACK);
    TIFFSetField(tiff, TIFFTAG_ROWSPERSTRIP, height);
    TIFFSetField(tiff, TIFFTAG_RESOLUTIONUNIT, RESUNIT_INCH);
    TIFFSetField(tiff, TIFFTAG_XRESOLUTION, x_dpi);
    TIFFSetField(tiff, TIFFTAG_YRESOLUTION, y_dpi);
    for (unsigned row = 0; row < height && status == Ok; row++)
        if (TIFFWriteScanline(tiff, data.Scan0 + (long)row * data.Stride, row, 0) < 0)
            status = Win32Error;
    GdipBitmapUnlockBits(image, &data);
    if (status == Ok && !TIFFWriteDirectory(tiff))
        status = Win32Error;
    return status;
}

Status StubSaveImageToFile(void *image, const unsigned short *file, const Guid *encoder, const EncoderParameters *params)
{
    int format;
    GdipGetImagePixelFormat(image, &format);
    if (memcmp(encoder, &TiffEncoder, sizeof(Guid)) || format != PixelFormat1bppIndexed)
        return GdipSaveImageToFile(image, file, encoder, params);
    char name[4096], *in = (char *)file, *out = name;
    size_t in_left = 0, out_left = sizeof name - 1;
    while (file[in_left])
        in_left++;
    in_left *= 2;
    iconv_t utf8 = iconv_open("UTF-8", "UTF-16LE");
    iconv(utf8, &in, &in_left, &out, &out_left);
    iconv_close(utf8);
    *out = 0;
    TIFF *tiff = TIFFOpen(name, "w");
    if (!tiff)
        return Win32Error;
    Status status = write_page(tiff, image, params);
    if (status == Ok && parameter(params, &SaveFlagParameter, 0) == MultiFrame) {
        open_tiff = tiff;
        open_image = image;
    } else {
        TIFFClose(tiff);
    }
    return status;
}

Status StubSaveAddImage(void *image, void *page, const EncoderParameters *params)
{
    if (!open_tiff || image != open_image)
        return GdipSaveAddImage(image, page, params);
    return write_page(open_tiff, page, params);
}

Status StubSaveAdd(void *image, const EncoderParameters *params)
{
    if (!open_tiff || image != open_image || parameter(params, &SaveFlagParameter, 0) != Flush)
        return GdipSaveAdd(image, params);
    TIFFClose(open_tiff);
    open_tiff = NULL;
    open_image = NULL;
    return Ok;
}
