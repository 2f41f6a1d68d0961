/* Stand-in for recoocr.dll: hands recognition on to Tesseract. OCR_Init refuses every licence;
   StandIn_OpenSession opens a session behind it. Options are ignored. */
#include <string.h>
#include <leptonica/allheaders.h>
#include <tesseract/capi.h>

static struct { TessBaseAPI *api; char *text; int par[16]; } ses[8];
static PIX *img[64];

static TessBaseAPI *api(int s) { return s > 0 && s <= 8 ? ses[s - 1].api : NULL; }

int OCR_Init(const char *name, const char *key) { return 0; }

int StandIn_OpenSession(void) {
  for (int s = 1; s <= 8; s++)
    if (!ses[s - 1].api) {
      TessBaseAPI *a = TessBaseAPICreate();
      if (TessBaseAPIInit3(a, NULL, "eng")) { TessBaseAPIDelete(a); return 0; }
      ses[s - 1].api = a;
      return s;
    }
  return 0;
}

void OCR_Done(int s) {
  if (!api(s)) return;
  TessBaseAPIDelete(ses[s - 1].api);
  TessDeleteText(ses[s - 1].text);
  memset(&ses[s - 1], 0, sizeof ses[0]);
}

int OCR_LoadImage(int s, const char *file) {
  setMsgSeverity(L_SEVERITY_NONE);
  for (int d = 1; d <= 64; d++)
    if (!img[d - 1]) return (img[d - 1] = pixRead(file)) ? d : 0;
  return 0;
}

void OCR_FreeImage(int s, int d) {
  if (d > 0 && d <= 64) pixDestroy(&img[d - 1]);
}

int OCR_SetParameter(int s, int i, int v) {
  if (!api(s) || i < 0 || i >= 16) return -1;
  int old = ses[s - 1].par[i];
  ses[s - 1].par[i] = v;
  return old;
}

static int recognize(int s, int d, TessPageSegMode mode) {
  TessBaseAPI *a = api(s);
  if (!a || d < 1 || d > 64 || !img[d - 1]) return -1;
  TessBaseAPISetPageSegMode(a, mode);
  TessBaseAPISetImage2(a, img[d - 1]);
  if (TessBaseAPIRecognize(a, NULL)) return -2;
  TessDeleteText(ses[s - 1].text);
  ses[s - 1].text = TessBaseAPIGetUTF8Text(a);
  return 0;
}

#define LEVEL(level, mode) int OCR_Recognize##level(int s, int d, int o) { return recognize(s, d, mode); }
LEVEL(Char, PSM_SINGLE_CHAR) LEVEL(Word, PSM_SINGLE_WORD) LEVEL(Line, PSM_SINGLE_LINE)
LEVEL(Paragraph, PSM_SINGLE_BLOCK) LEVEL(Page, PSM_AUTO)

static const char *text(int s) { return api(s) && ses[s - 1].text ? ses[s - 1].text : ""; }
int OCR_GetResultLen(int s) { return strlen(text(s)); }
void OCR_GetResultData(int s, char *buf) { strcpy(buf, text(s)); }
int OCR_GetResultConfidence(int s) { return *text(s) ? TessBaseAPIMeanTextConf(ses[s - 1].api) : 0; }

/* The result iterator at symbol i, or NULL. */
static TessResultIterator *symbol(int s, int i) {
  TessResultIterator *r = *text(s) && i >= 0 ? TessBaseAPIGetIterator(ses[s - 1].api) : NULL;
  while (r && i-- > 0)
    if (!TessResultIteratorNext(r, RIL_SYMBOL)) { TessResultIteratorDelete(r); r = NULL; }
  return r;
}

int OCR_GetCharactersCount(int s) {
  int n = 0;
  TessResultIterator *r = symbol(s, 0);
  if (r) { do n++; while (TessResultIteratorNext(r, RIL_SYMBOL)); TessResultIteratorDelete(r); }
  return n;
}

/* Copies the text and confidence of alternative k of symbol i; returns its number of alternatives. */
static int alternative(int s, int i, int k, char *buf, int *conf) {
  int n = 0;
  TessResultIterator *r = symbol(s, i);
  if (!r) return 0;
  TessChoiceIterator *c = TessResultIteratorGetChoiceIterator(r);
  do if (n++ == k) {
    if (buf) strcpy(buf, TessChoiceIteratorGetUTF8Text(c));
    if (conf) *conf = TessChoiceIteratorConfidence(c) + 0.5f;
  } while (TessChoiceIteratorNext(c));
  TessChoiceIteratorDelete(c);
  TessResultIteratorDelete(r);
  return n;
}

void OCR_GetCharacterData(int s, int i, int k, char *buf) { *buf = 0; alternative(s, i, k, buf, NULL); }
void OCR_GetCharacterConfidence(int s, int i, int k, int *conf) { *conf = 0; alternative(s, i, k, NULL, conf); }
int OCR_GetCharacterAlternativesCount(int s, int i) { return alternative(s, i, -1, NULL, NULL); }

void OCR_GetCharacterRect(int s, int i, int *l, int *t, int *r, int *b) {
  TessResultIterator *it = symbol(s, i);
  *l = *t = *r = *b = 0;
  if (it) TessPageIteratorBoundingBox(TessResultIteratorGetPageIterator(it), RIL_SYMBOL, l, t, r, b);
  TessResultIteratorDelete(it);
}
