/*
 * Stand-in for SII_PDF.DLL, the PDF Converter core library: a Windows DLL that can't be had here.
 * It exports, under plain names, only the functions that the project calls; Mono maps the stdcall
 * names (_OpenPDF@20 ...) onto them through the <dllmap> in each caller's .config. Documents are
 * read with poppler-glib. The 22 text layout setters are a plain stand-in: poppler has no such
 * parameters, so the values are only kept.
 */
#define _GNU_SOURCE
#include <poppler.h>
#include <stdio.h>
#include <string.h>

/* Open documents by handle; a handle is never given out twice. */
static GHashTable *documents;
static int last_handle;

static PopplerDocument *document_of(const int *handle)
{
    if (handle == NULL || documents == NULL)
        return NULL;
    return g_hash_table_lookup(documents, GINT_TO_POINTER(*handle));
}

/* A PDF names itself in its first kilobyte. */
static int is_pdf(const char *file)
{
    char head[1024];
    size_t length;
    FILE *in = fopen(file, "rb");

    if (in == NULL)
        return 0;
    length = fread(head, 1, sizeof head, in);
    fclose(in);
    return memmem(head, length, "%PDF-", 5) != NULL;
}

static PopplerDocument *open_document(const char *file, const char *password, GError **error)
{
    GFile *path = g_file_new_for_path(file);
    PopplerDocument *document = poppler_document_new_from_gfile(path, password, NULL, error);

    g_object_unref(path);
    return document;
}

/* 0 and a handle; 1 missing or not a PDF; 2 no pages; 3 damaged; 4 neither password opens it;
 * 5 copying its text is forbidden and ignoreProtect is false. */
int OpenPDF(const char *file, int ignoreProtect, const char *userPassword, const char *ownerPassword, int *handle)
{
    GError *error = NULL;
    PopplerDocument *document;
    int code;

    if (file == NULL || handle == NULL || !is_pdf(file))
        return 1;
    document = open_document(file, userPassword, &error);
    if (document == NULL && g_error_matches(error, POPPLER_ERROR, POPPLER_ERROR_ENCRYPTED)
        && ownerPassword != NULL && *ownerPassword != '\0') {
        g_clear_error(&error);
        document = open_document(file, ownerPassword, &error);
    }
    if (document == NULL) {
        code = error->domain != POPPLER_ERROR ? 1
            : error->code == POPPLER_ERROR_ENCRYPTED ? 4
            : error->code == POPPLER_ERROR_BAD_CATALOG ? 2 : 3;
        g_error_free(error);
        return code;
    }
    code = poppler_document_get_n_pages(document) < 1 ? 2
        : !ignoreProtect && !(poppler_document_get_permissions(document) & POPPLER_PERMISSIONS_OK_TO_COPY) ? 5 : 0;
    if (code != 0) {
        g_object_unref(document);
        return code;
    }
    if (documents == NULL)
        documents = g_hash_table_new_full(g_direct_hash, g_direct_equal, NULL, g_object_unref);
    *handle = ++last_handle;
    g_hash_table_insert(documents, GINT_TO_POINTER(*handle), document);
    return 0;
}

/* Non-zero when the handle was open. */
int ClosePDF(int *handle)
{
    return handle != NULL && documents != NULL && g_hash_table_remove(documents, GINT_TO_POINTER(*handle));
}

int GetNumPages(int *handle)
{
    PopplerDocument *document = document_of(handle);

    return document == NULL ? 0 : poppler_document_get_n_pages(document);
}

/* Writes pages first to last (from 0, both included, last capped at the final page) as UTF-8
 * text, or as an HTML page with the text escaped. Non-zero on success. */
static int convert(int first, int last, int *handle, const char *outputFile, int html)
{
    PopplerDocument *document = document_of(handle);
    FILE *out;
    int count, i;

    if (document == NULL || outputFile == NULL)
        return 0;
    count = poppler_document_get_n_pages(document);
    if (last >= count)
        last = count - 1;
    if (first < 0 || first > last || (out = fopen(outputFile, "wb")) == NULL)
        return 0;
    if (html)
        fputs("<html><head><meta charset=\"utf-8\"></head><body><pre>\n", out);
    for (i = first; i <= last; i++) {
        PopplerPage *page = poppler_document_get_page(document, i);
        char *text = page == NULL ? NULL : poppler_page_get_text(page);
        char *escaped = text != NULL && html ? g_markup_escape_text(text, -1) : NULL;

        fprintf(out, "%s\n", escaped != NULL ? escaped : text != NULL ? text : "");
        g_free(escaped);
        g_free(text);
        if (page != NULL)
            g_object_unref(page);
    }
    if (html)
        fputs("</pre></body></html>\n", out);
    return fclose(out) == 0;
}

int ConvertPDFToTextFile(int first, int last, int *handle, const char *outputFile)
{
    return convert(first, last, handle, outputFile, 0);
}

int ConvertPDFToHTMLFile(int first, int last, int *handle, const char *outputFile)
{
    return convert(first, last, handle, outputFile, 1);
}

/* The text layout settings: kept, not used. */
#define TEXT_SETTING(name) static double name; void Set##name(double value) { name = value; }
TEXT_SETTING(blkOverlapSlack)
TEXT_SETTING(flowMaxDeltaY)
TEXT_SETTING(blkMaxFontSizeRatio)
TEXT_SETTING(blkMaxSpacing)
TEXT_SETTING(lineMaxSubscriptDeltaX)
TEXT_SETTING(lineMaxSuperscriptDeltaX)
TEXT_SETTING(lineMinSuperscriptFontSizeRatio)
TEXT_SETTING(lineMaxSuperscriptFontSizeRatio)
TEXT_SETTING(lineMinSubscriptFontSizeRatio)
TEXT_SETTING(lineMaxSubscriptFontSizeRatio)
TEXT_SETTING(lineMinSubscriptOverlap)
TEXT_SETTING(lineMinSuperscriptOverlap)
TEXT_SETTING(lineMinDeltaX)
TEXT_SETTING(lineOverlapSlack)
TEXT_SETTING(lineMaxBaselineDelta)
TEXT_SETTING(lineMaxFontSizeRatio)
TEXT_SETTING(dupMaxDeltaX)
TEXT_SETTING(dupMaxDeltaY)
TEXT_SETTING(wordDefMinSpaceWidth)
TEXT_SETTING(wordDefMaxSpaceWidth)
TEXT_SETTING(wordMaxSpaceWidth)
TEXT_SETTING(wordMinSpaceWidth)
