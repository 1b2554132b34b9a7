/* Stand-in for sbEvPrinter.dll, the Evolis card printer SDK that 037 (QualaRix.vb) declares,
   which can't be had here: a native library with just the declared functions, loaded by Mono
   through the dllmap of GEvoSB.dll.config. The printer is always present, its feeders never run
   empty, and a card moves between feeder, print head, antenna and out as the calls ask. The page
   is kept as the list of its drawing calls (text, images, barcodes, with the settings they use);
   sbEvPrintPage appends it to G7PATH/PRINT/sbEvPrinter.txt, ejects the card and starts a new page.
   The page's device context (sbEvPageGetSreenDC) is drawn on with Windows' GDI text calls, which
   Mono has not: SelraLia.dll.config maps gdi32 here, and the text drawn on that context goes into
   the page as the SDK's own text calls do. Any other context is one that Mono's Graphics.GetHdc
   hands out, which is its GDI+ graphics (libgdiplus): the text is drawn there through GDI+.
   The page's context is also taken by GDI+ (Graphics.FromHdc): what is drawn through it lands on a
   bitmap of the card, and the page holds the box of its drawn pixels. */
#include <dlfcn.h>
#include <stdio.h>
#include <stdlib.h>
#include <string.h>
#include <stdarg.h>
#include <sys/stat.h>
#include <sys/mman.h>
#include <malloc.h>

enum { EEvoOK = 0, EEvoErrorCommand = 10 };
enum { NoCard, AtHead, AtAntenna };
/* The card at 300 dpi, 85.6 mm either way, as X runs along its short side. */
enum { PageDots = 1011 };

static int created, position, feeder, feederType, cardType, printMode;
static int textColor, textAlign, fontHeight, fontWidth, fontWeight, fontAngle, bold, italic, underlined;
static int angle, insertMode, background = 0xFFFFFF, luminosity, contrastColor, contrastBlack, contrastThermo, blackConversion;
static char fontName[64] = "Arial";
static char *page;
static size_t pageLength;

static void add(const char *format, ...)
{
    char line[1024];
    va_list args;
    va_start(args, format);
    int n = vsnprintf(line, sizeof line, format, args);
    va_end(args);
    if (n < 0) return;
    if (n >= (int)sizeof line) n = sizeof line - 1;
    page = realloc(page, pageLength + n + 2);
    memcpy(page + pageLength, line, n);
    pageLength += n;
    page[pageLength++] = '\n';
    page[pageLength] = 0;
}

void sbEvSetDebugMode(unsigned char value) { (void)value; }
int sbEvGetVersion(void) { return 100; }
unsigned char sbEvCreate(int mode) { (void)mode; created = 1; return 1; }
void sbEvDestroy(void) { created = 0; position = NoCard; }
int sbEvInitPrinter(void) { return created ? EEvoOK : EEvoErrorCommand; }
int sbEvSetBacSelection(int selection) { feeder = selection; return EEvoOK; }
void sbEvSetPrintMode(unsigned char mode) { printMode = mode; }
void sbEvSetLuminositeContrast(int lum, int ymc, int black, int thermo) { luminosity = lum; contrastColor = ymc; contrastBlack = black; contrastThermo = thermo; }
void sbEvSetBlackConversion(unsigned char type) { blackConversion = type; }
void sbEvSetTypeCarte(int type) { cardType = type; }
void sbEvSetTypeChargeur(int type) { feederType = type; }
int sbEvDetectTypeChargeur(int *type) { *type = feederType; return EEvoOK; }

/* Feeders empty (bit per feeder), near empty, full: none. */
int sbEvGetCardState(int *empty, int *nearEmpty, int *full) { *empty = 0; *nearEmpty = 0; *full = 0; return EEvoOK; }

/* A card is taken from the selected feeder when none is in the printer. */
int sbEvCarteSousTete(void) { position = AtHead; return EEvoOK; }
int sbEvCarteSousAntenne(void) { position = AtAntenna; return EEvoOK; }
int sbSetPosSousAntenne(int pos) { add("antenna position %d", pos); return EEvoOK; }
int sbEvRejecteCarte(void) { if (position == NoCard) return EEvoErrorCommand; position = NoCard; return EEvoOK; }
int sbEvEjecteCarte(void) { if (position == NoCard) return EEvoErrorCommand; position = NoCard; return EEvoOK; }

static unsigned *pageBits;
void sbEvPageClear(void) { pageLength = 0; if (page) page[0] = 0; if (pageBits) memset(pageBits, 0, PageDots * PageDots * 4); }
void sbEvPageSetAngleOrigine(int value) { angle = value; }
void sbEvPageSetBackGroundColor(int *color) { background = *color; add("background color %06X", background); }
int sbEvPageSetImageBackGround(const char *file, int rotation) { add("background image \"%s\" rotation %d", file, rotation); return 0; }
static void *pageContext(void);
int sbEvPageGetSreenDC(void) { return (int)(long)pageContext(); }
void sbEvPageApercu(int hdc, int x, int y, int width, int height) { (void)hdc; (void)x; (void)y; (void)width; (void)height; }
void sbEvPageImageInsertMode(int mode) { insertMode = mode; }
void sbEvSetImageBorder(int width, int color) { add("image border %d %06X", width, color); }
void sbEvPageSetTextColor(int color) { textColor = color; }
void sbEvPageSetBkColor(unsigned char transparent, int color) { add("text background %s %06X", transparent ? "transparent" : "opaque", color); }
void sbEvPageSetFontName(const char *name) { snprintf(fontName, sizeof fontName, "%s", name); }
void sbEvPageSetFontHeight(int height) { fontHeight = height; }
void sbEvPageSetFontOrientation(int value) { fontAngle = value; }
void sbEvPageSetFontBold(unsigned char yes) { bold = yes; }
void sbEvPageSetFontItalic(unsigned char yes) { italic = yes; }
void sbEvPageSetFontUnderlined(unsigned char yes) { underlined = yes; }
void sbEvPageSetFontWidth(int width) { fontWidth = width; }
void sbEvPageSetFontWeight(int weight) { fontWeight = weight; }
void sbEvSetTextAlign(int mode) { textAlign = mode; }

void sbEvPageTextDraw(const char *text, int x, int y)
{
    add("text %d,%d \"%s\" font %s %dx%d%s%s%s angle %d color %06X align %d", x, y, text, fontName, fontWidth, fontHeight,
        bold ? " bold" : "", italic ? " italic" : "", underlined ? " underlined" : "", fontAngle, textColor, textAlign);
}

int sbEvPageImageDraw(const char *file, int rotation, int x, int y, int width, int height)
{
    FILE *f = fopen(file, "rb");
    if (!f) return 1;
    fclose(f);
    add("image %d,%d %dx%d \"%s\" rotation %d from %s", x, y, width, height, file, rotation, insertMode ? "top left" : "bottom left");
    return 0;
}

void sbEvSetCodeBarre(const char *code, int x, int y, int type, int ratio, int factor, int height, int rotation, int labelHeight)
{
    add("barcode %d,%d \"%s\" %s ratio %d factor %d height %d rotation %d label %d", x, y, code, type ? "code39" : "2of5 interleaved",
        ratio, factor, height, rotation, labelHeight);
}

/* The page goes on the card under the head, then the card is ejected. */
int sbEvPrintPage(unsigned char printToFile)
{
    (void)printToFile;
    if (position != AtHead) return EEvoErrorCommand;
    const char *root = getenv("G7PATH");
    char path[4096];
    snprintf(path, sizeof path, "%s/PRINT", root ? root : ".");
    mkdir(path, 0777);
    strncat(path, "/sbEvPrinter.txt", sizeof path - strlen(path) - 1);
    FILE *f = fopen(path, "a");
    if (!f) return EEvoErrorCommand;
    /* What was drawn on the page's bitmap: the box of its drawn (not transparent) pixels. */
    int left = PageDots, top = PageDots, right = -1, bottom = -1;
    for (int y = 0; pageBits && y < PageDots; y++)
        for (int x = 0; x < PageDots; x++)
            if (pageBits[y * PageDots + x] >> 24) {
                if (x < left) left = x;
                if (x > right) right = x;
                if (y < top) top = y;
                if (y > bottom) bottom = y;
            }
    if (right >= 0) add("drawing %d,%d %dx%d", left, top, right - left + 1, bottom - top + 1);
    fprintf(f, "page feeder %d feeder type %d card type %d mode %s luminosity %d contrast %d/%d/%d black conversion %d angle %d\n%s",
        feeder, feederType, cardType, printMode ? "sublimation" : "thermo", luminosity, contrastColor, contrastBlack, contrastThermo,
        blackConversion, angle, page ? page : "");
    fputs("end of page\n", f);
    fclose(f);
    position = NoCard;
    sbEvPageClear();
    return EEvoOK;
}

/* GDI on the page's device context: fonts made from a LOGFONT (face name in UTF-16), selected into
   the context, text drawn with the context's colours and alignment, measured at the font's size. */
typedef unsigned short wchar16;
typedef struct { int height, width, escapement, orientation, weight; unsigned char italic, underline, strikeOut,
    charSet, outPrecision, clipPrecision, quality, pitchAndFamily; wchar16 faceName[32]; } LogFont;
typedef struct { int cx, cy; } GdiSize;
static LogFont fonts[64];
static unsigned char fontUsed[64];
static int selectedFont, gdiTextColor, gdiBkColor = 0xFFFFFF, gdiBkMode = 1, gdiAlign;

static void narrow(const wchar16 *text, int length, char *out, size_t size)
{
    size_t n = 0;
    for (int i = 0; (length < 0 ? text[i] != 0 : i < length) && n + 1 < size; i++) out[n++] = text[i] < 128 ? (char)text[i] : '?';
    out[n] = 0;
}

void *CreateFontIndirect(const LogFont *font)
{
    for (int i = 0; i < 64; i++)
        if (!fontUsed[i]) { fonts[i] = *font; fontUsed[i] = 1; return (void *)(long)(i + 1); }
    return NULL;
}
void *SelectObject(void *dc, void *object) { (void)dc; long old = selectedFont; selectedFont = (int)(long)object; return (void *)old; }
void *DeleteObject(void *object) { long i = (long)object; if (i >= 1 && i <= 64) fontUsed[i - 1] = 0; return (void *)1; }
int SetBkMode(void *dc, int mode) { (void)dc; int old = gdiBkMode; gdiBkMode = mode; return old; }
int SetTextColor(void *dc, int color) { (void)dc; int old = gdiTextColor; gdiTextColor = color; return old; }
int SetBkColor(void *dc, int color) { (void)dc; int old = gdiBkColor; gdiBkColor = color; return old; }
int SetTextAlign(void *dc, int flags) { (void)dc; int old = gdiAlign; gdiAlign = flags; return old; }

/* GDI+ of libgdiplus, where Mono's graphics are. */
typedef struct { float x, y, width, height; } RectF;
static struct {
    int (*CreateFontFamilyFromName)(const wchar16 *, void *, void **);
    int (*GetGenericFontFamilySansSerif)(void **);
    int (*DeleteFontFamily)(void *);
    int (*GetEmHeight)(void *, int, unsigned short *);
    int (*GetCellAscent)(void *, int, unsigned short *);
    int (*GetCellDescent)(void *, int, unsigned short *);
    int (*CreateFont)(void *, float, int, int, void **);
    int (*DeleteFont)(void *);
    int (*StringFormatGetGenericTypographic)(void **);
    int (*MeasureString)(void *, const wchar16 *, int, void *, const RectF *, void *, RectF *, int *, int *);
    int (*CreatePath)(int, void **);
    int (*AddPathString)(void *, const wchar16 *, int, void *, int, float, const RectF *, void *);
    int (*FillPath)(void *, void *, void *);
    int (*DeletePath)(void *);
    int (*CreateSolidFill)(unsigned, void **);
    int (*DeleteBrush)(void *);
    int (*FillRectangle)(void *, void *, float, float, float, float);
    int (*SaveGraphics)(void *, unsigned *);
    int (*RestoreGraphics)(void *, unsigned);
    int (*SetClipRectI)(void *, int, int, int, int, int);
    int (*TranslateWorldTransform)(void *, float, float, int);
    int (*RotateWorldTransform)(void *, float, int);
    int (*ScaleWorldTransform)(void *, float, float, int);
    int (*GetDC)(void *, void **);
    int (*ReleaseDC)(void *, void *);
    int (*CreateBitmapFromScan0)(int, int, int, int, void *, void **);
    int (*GetImageGraphicsContext)(void *, void **);
} gp;
static const char *gpNames[] = { "GdipCreateFontFamilyFromName", "GdipGetGenericFontFamilySansSerif", "GdipDeleteFontFamily",
    "GdipGetEmHeight", "GdipGetCellAscent", "GdipGetCellDescent", "GdipCreateFont", "GdipDeleteFont",
    "GdipStringFormatGetGenericTypographic", "GdipMeasureString", "GdipCreatePath", "GdipAddPathString", "GdipFillPath", "GdipDeletePath",
    "GdipCreateSolidFill", "GdipDeleteBrush",
    "GdipFillRectangle", "GdipSaveGraphics", "GdipRestoreGraphics", "GdipSetClipRectI", "GdipTranslateWorldTransform",
    "GdipRotateWorldTransform", "GdipScaleWorldTransform", "GdipGetDC", "GdipReleaseDC", "GdipCreateBitmapFromScan0",
    "GdipGetImageGraphicsContext" };
static int gdipLoaded(void)
{
    static int loaded = -1;
    if (loaded < 0) {
        void *lib = dlopen("libgdiplus.so.0", RTLD_NOW);
        loaded = lib != NULL;
        for (size_t i = 0; loaded && i < sizeof gpNames / sizeof *gpNames; i++) loaded = (((void **)&gp)[i] = dlsym(lib, gpNames[i])) != NULL;
    }
    return loaded;
}

/* The page's context: GDI+ takes a context that is one of its graphics on a memory bitmap, and gives a new
   graphics on that bitmap. It is a copy of the page bitmap's graphics, mapped at a low address given as a hint
   (256 MB), which the kernel takes where it is free, so that it fits the Integer that 037 declares the context. */
static void *pageDC;
static void *pageContext(void)
{
    void *bitmap, *g;
    if (pageDC || !gdipLoaded()) return pageDC;
    pageBits = calloc(PageDots * PageDots, 4);
    if (gp.CreateBitmapFromScan0(PageDots, PageDots, PageDots * 4, 0xE200B /* 32 bpp premultiplied ARGB */, pageBits, &bitmap) != 0
        || gp.GetImageGraphicsContext(bitmap, &g) != 0) return NULL;
    size_t size = malloc_usable_size(g);
    void *low = mmap((void *)0x10000000, size, PROT_READ | PROT_WRITE, MAP_PRIVATE | MAP_ANONYMOUS, -1, 0);
    if (low == MAP_FAILED) return NULL;
    memcpy(low, g, size);
    return pageDC = low;
}

/* A GDI+ font of the LOGFONT's face and style: a positive height is the cell's (ascent and descent),
   a negative one the em's, in pixels. The text is measured as it is drawn; ascent and cell in pixels. */
typedef struct { void *family, *font, *format; int namedFamily, style; float size, ascent, cell; RectF box; } GdipText;
static int gdipText(void *g, const LogFont *f, const wchar16 *text, int length, GdipText *t)
{
    if (!gdipLoaded()) return 0;
    int style = (f->weight >= 700 ? 1 : 0) | (f->italic ? 2 : 0) | (f->underline ? 4 : 0) | (f->strikeOut ? 8 : 0);
    unsigned short em, ascent, descent;
    t->namedFamily = gp.CreateFontFamilyFromName(f->faceName, NULL, &t->family) == 0;
    if (!t->namedFamily && gp.GetGenericFontFamilySansSerif(&t->family) != 0) return 0;
    gp.GetEmHeight(t->family, style, &em);
    gp.GetCellAscent(t->family, style, &ascent);
    gp.GetCellDescent(t->family, style, &descent);
    float size = f->height < 0 ? -f->height : (float)f->height * em / (ascent + descent);
    t->ascent = size * ascent / em;
    t->cell = size * (ascent + descent) / em;
    t->style = style;
    t->size = size;
    gp.CreateFont(t->family, size, style, 2 /* pixels */, &t->font);
    gp.StringFormatGetGenericTypographic(&t->format);
    RectF layout = { 0, 0, 0, 0 };
    gp.MeasureString(g, text, length, t->font, &layout, t->format, &t->box, NULL, NULL);
    return 1;
}
static void gdipTextEnd(GdipText *t)
{
    gp.DeleteFont(t->font);
    if (t->namedFamily) gp.DeleteFontFamily(t->family);
}
static unsigned argb(int color) { return 0xFF000000u | (color & 0xFF) << 16 | (color & 0xFF00) | (color >> 16 & 0xFF); }

/* The text stands at its reference point by the context's alignment (top, baseline or bottom), turned
   by the escapement about it, each character as wide as the font says; clipped to clip when given. */
static int gdipDraw(void *g, const LogFont *f, int x, int y, const wchar16 *text, int length, const int *clip)
{
    GdipText t;
    void *brush, *path;
    unsigned state;
    if (!gdipText(g, f, text, length, &t)) return 0;
    RectF layout = { 0, (gdiAlign & 24) == 24 ? -t.ascent : (gdiAlign & 8) ? -t.cell : 0, 0, 0 };
    /* GDI+ neither turns, clips nor fills a graphics whose context is out: the context is given back while it draws. */
    int out = gp.ReleaseDC(g, g) == 0;
    gp.SaveGraphics(g, &state);
    if (clip) gp.SetClipRectI(g, clip[0], clip[1], clip[2] - clip[0], clip[3] - clip[1], 0);
    gp.TranslateWorldTransform(g, (float)x, (float)y, 0);
    gp.RotateWorldTransform(g, -f->escapement / 10.0f, 0);
    if (f->width && t.box.width > 0) gp.ScaleWorldTransform(g, length * f->width / t.box.width, 1, 0);
    if (gdiBkMode == 2) {
        gp.CreateSolidFill(argb(gdiBkColor), &brush);
        gp.FillRectangle(g, brush, 0, layout.y, t.box.width, t.cell);
        gp.DeleteBrush(brush);
    }
    gp.CreateSolidFill(argb(gdiTextColor), &brush);
    /* The text is filled as its outline, which is stretched to the width as a shape is (drawn text keeps its spacing). */
    gp.CreatePath(0, &path);
    gp.AddPathString(path, text, length, t.family, t.style, t.size, &layout, t.format);
    gp.FillPath(g, brush, path);
    gp.DeletePath(path);
    gp.DeleteBrush(brush);
    gp.RestoreGraphics(g, state);
    if (out) gp.GetDC(g, &g);
    gdipTextEnd(&t);
    return 1;
}

static int gdiText(void *dc, int x, int y, const wchar16 *text, int length, const int *clip)
{
    if (selectedFont < 1) return 0;
    const LogFont *f = &fonts[selectedFont - 1];
    if (dc != pageDC) return gdipDraw(dc, f, x, y, text, length, clip);
    char face[33], line[512];
    narrow(f->faceName, -1, face, sizeof face);
    narrow(text, length, line, sizeof line);
    add("text %d,%d \"%s\" font %s %dx%d%s%s%s angle %d color %06X %s %06X align %d", x, y, line, face, f->width, f->height,
        f->weight >= 700 ? " bold" : "", f->italic ? " italic" : "", f->underline ? " underlined" : "", f->escapement / 10,
        gdiTextColor, gdiBkMode == 1 ? "transparent" : "opaque", gdiBkColor, gdiAlign);
    return 1;
}
int TextOut(void *dc, int x, int y, const wchar16 *text, int length) { return gdiText(dc, x, y, text, length, NULL); }
int ExtTextOut(void *dc, int x, int y, int options, const int *clip, const wchar16 *text, int length, const int *dx)
{
    (void)dx;
    return gdiText(dc, x, y, text, length, options & 4 /* ETO_CLIPPED */ ? clip : NULL);
}
/* A character is as wide as the font says, a line as high as the font; on the page's context a character
   the font gives no width is half its height wide, on a GDI+ graphics it is measured. */
int GetTextExtentPoint32(void *dc, const wchar16 *text, int length, GdiSize *size)
{
    GdipText t;
    if (selectedFont < 1) return 0;
    const LogFont *f = &fonts[selectedFont - 1];
    int height = f->height < 0 ? -f->height : f->height;
    if (dc != pageDC && gdipText(dc, f, text, length, &t)) {
        size->cx = f->width ? length * f->width : (int)(t.box.width + 0.5f);
        size->cy = (int)(t.cell + 0.5f);
        gdipTextEnd(&t);
        return 1;
    }
    size->cx = length * (f->width ? f->width : height / 2);
    size->cy = height;
    return 1;
}
