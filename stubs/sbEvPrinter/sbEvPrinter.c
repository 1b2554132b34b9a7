/* Stand-in for sbEvPrinter.dll, the Evolis card printer SDK that 037 (QualaRix.vb) declares,
   which can't be had here: a native library with just the declared functions, loaded by Mono
   through the dllmap of GEvoSB.dll.config. The printer is always present, its feeders never run
   empty, and a card moves between feeder, print head, antenna and out as the calls ask. The page
   is kept as the list of its drawing calls (text, images, barcodes, with the settings they use);
   sbEvPrintPage appends it to G7PATH/PRINT/sbEvPrinter.txt, ejects the card and starts a new page.
   The page's device context (sbEvPageGetSreenDC) is drawn on with Windows' GDI text calls, which
   Mono has not: SelraLia.dll.config maps gdi32 here, and the text drawn on that context goes into
   the page as the SDK's own text calls do. */
#include <stdio.h>
#include <stdlib.h>
#include <string.h>
#include <stdarg.h>
#include <sys/stat.h>

enum { EEvoOK = 0, EEvoErrorCommand = 10 };
enum { NoCard, AtHead, AtAntenna };
enum { ScreenDC = 1 };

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

void sbEvPageClear(void) { pageLength = 0; if (page) page[0] = 0; }
void sbEvPageSetAngleOrigine(int value) { angle = value; }
void sbEvPageSetBackGroundColor(int *color) { background = *color; add("background color %06X", background); }
int sbEvPageSetImageBackGround(const char *file, int rotation) { add("background image \"%s\" rotation %d", file, rotation); return 0; }
/* No screen here: the page has no device context for drawing. */
int sbEvPageGetSreenDC(void) { return ScreenDC; }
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
static int fontCount, selectedFont, gdiTextColor, gdiBkColor = 0xFFFFFF, gdiBkMode = 1, gdiAlign;

static void narrow(const wchar16 *text, int length, char *out, size_t size)
{
    size_t n = 0;
    for (int i = 0; (length < 0 ? text[i] != 0 : i < length) && n + 1 < size; i++) out[n++] = text[i] < 128 ? (char)text[i] : '?';
    out[n] = 0;
}

void *CreateFontIndirect(const LogFont *font)
{
    if (fontCount == 64) return NULL;
    fonts[fontCount] = *font;
    return (void *)(long)(++fontCount);
}
void *SelectObject(void *dc, void *object) { (void)dc; long old = selectedFont; selectedFont = (int)(long)object; return (void *)old; }
void *DeleteObject(void *object) { (void)object; return (void *)1; }
int SetBkMode(void *dc, int mode) { (void)dc; int old = gdiBkMode; gdiBkMode = mode; return old; }
int SetTextColor(void *dc, int color) { (void)dc; int old = gdiTextColor; gdiTextColor = color; return old; }
int SetBkColor(void *dc, int color) { (void)dc; int old = gdiBkColor; gdiBkColor = color; return old; }
int SetTextAlign(void *dc, int flags) { (void)dc; int old = gdiAlign; gdiAlign = flags; return old; }

static int gdiText(void *dc, int x, int y, const wchar16 *text, int length)
{
    if ((long)dc != ScreenDC || selectedFont < 1) return 0;
    const LogFont *f = &fonts[selectedFont - 1];
    char face[33], line[512];
    narrow(f->faceName, -1, face, sizeof face);
    narrow(text, length, line, sizeof line);
    add("text %d,%d \"%s\" font %s %dx%d%s%s%s angle %d color %06X %s %06X align %d", x, y, line, face, f->width, f->height,
        f->weight >= 700 ? " bold" : "", f->italic ? " italic" : "", f->underline ? " underlined" : "", f->escapement / 10,
        gdiTextColor, gdiBkMode == 1 ? "transparent" : "opaque", gdiBkColor, gdiAlign);
    return 1;
}
int TextOut(void *dc, int x, int y, const wchar16 *text, int length) { return gdiText(dc, x, y, text, length); }
int ExtTextOut(void *dc, int x, int y, int options, const void *clip, const wchar16 *text, int length, const int *dx)
{
    (void)options; (void)clip; (void)dx;
    return gdiText(dc, x, y, text, length);
}
/* A character is as wide as the font says (half its height when it says 0), a line as high as the font. */
int GetTextExtentPoint32(void *dc, const wchar16 *text, int length, GdiSize *size)
{
    (void)dc; (void)text;
    if (selectedFont < 1) return 0;
    const LogFont *f = &fonts[selectedFont - 1];
    int height = f->height < 0 ? -f->height : f->height;
    size->cx = length * (f->width ? f->width : height / 2);
    size->cy = height;
    return 1;
}
