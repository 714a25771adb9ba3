/* Stand-in for Windows' ole32.dll and the shell link object, for the setup form under Mono, whose
   `New` of a ComImport class calls CoCreateInstance. Only the shell link class is served. Its
   object has IShellLinkW's SetPath, SetArguments and SetWorkingDirectory, and IPersistFile's Save,
   which writes the shortcut as a plain text file: target, arguments and working folder, one a
   line, with backslashes read as folder separators. Its other methods answer E_NOTIMPL. */
#include <errno.h>
#include <stddef.h>
#include <stdint.h>
#include <stdio.h>
#include <stdlib.h>
#include <string.h>

typedef int32_t HRESULT;
typedef uint16_t WCHAR;
typedef struct {
    uint32_t data1;
    uint16_t data2, data3;
    uint8_t data4[8];
} GUID;

#define S_OK 0
#define E_NOTIMPL ((HRESULT)0x80004001)
#define E_NOINTERFACE ((HRESULT)0x80004002)
#define E_FAIL ((HRESULT)0x80004005)
#define REGDB_E_CLASSNOTREG ((HRESULT)0x80040154)
#define PATH_NOT_FOUND ((HRESULT)0x80070003) /* HRESULT_FROM_WIN32(ERROR_PATH_NOT_FOUND) */
#define OLE_GUID(n) {n, 0, 0, {0xC0, 0, 0, 0, 0, 0, 0, 0x46}}

static const GUID CLSID_ShellLink = OLE_GUID(0x00021401);
static const GUID IID_IUnknown = OLE_GUID(0x00000000);
static const GUID IID_IShellLinkW = OLE_GUID(0x000214F9);
static const GUID IID_IPersist = OLE_GUID(0x0000010C);
static const GUID IID_IPersistFile = OLE_GUID(0x0000010B);

typedef struct {
    void **linkVtbl; /* IUnknown and IShellLinkW */
    void **fileVtbl; /* IPersist and IPersistFile */
    int refs;
    char *path, *arguments, *workingDirectory;
} ShellLink;

/* The object behind either of its interface pointers. */
static ShellLink *object(void *self, int isFile)
{
    return isFile ? (ShellLink *)((char *)self - offsetof(ShellLink, fileVtbl)) : self;
}

/* UTF-8 of a UTF-16 string, with backslashes turned into slashes when asked. */
static char *utf8(const WCHAR *s, int slashes)
{
    size_t n = 0;
    while (s[n])
        n++;
    char *out = malloc(n * 3 + 1), *o = out;
    for (size_t i = 0; i < n; i++) {
        uint32_t c = s[i];
        if (c >= 0xD800 && c < 0xDC00 && s[i + 1] >= 0xDC00 && s[i + 1] < 0xE000)
            c = 0x10000 + ((c - 0xD800) << 10) + (s[++i] - 0xDC00);
        if (c == '\\' && slashes)
            c = '/';
        if (c < 0x80) {
            *o++ = c;
        } else if (c < 0x800) {
            *o++ = 0xC0 | c >> 6;
            *o++ = 0x80 | (c & 0x3F);
        } else if (c < 0x10000) {
            *o++ = 0xE0 | c >> 12;
            *o++ = 0x80 | (c >> 6 & 0x3F);
            *o++ = 0x80 | (c & 0x3F);
        } else {
            *o++ = 0xF0 | c >> 18;
            *o++ = 0x80 | (c >> 12 & 0x3F);
            *o++ = 0x80 | (c >> 6 & 0x3F);
            *o++ = 0x80 | (c & 0x3F);
        }
    }
    *o = 0;
    return out;
}

static void set(char **field, const WCHAR *value, int slashes)
{
    free(*field);
    *field = utf8(value, slashes);
}

static HRESULT queryInterface(ShellLink *link, const GUID *iid, void **ppv)
{
    if (!memcmp(iid, &IID_IUnknown, sizeof *iid) || !memcmp(iid, &IID_IShellLinkW, sizeof *iid))
        *ppv = &link->linkVtbl;
    else if (!memcmp(iid, &IID_IPersist, sizeof *iid) || !memcmp(iid, &IID_IPersistFile, sizeof *iid))
        *ppv = &link->fileVtbl;
    else {
        *ppv = 0;
        return E_NOINTERFACE;
    }
    link->refs++;
    return S_OK;
}

static uint32_t release(ShellLink *link)
{
    uint32_t refs = --link->refs;
    if (refs == 0) {
        free(link->path);
        free(link->arguments);
        free(link->workingDirectory);
        free(link);
    }
    return refs;
}

static HRESULT linkQueryInterface(void *self, const GUID *iid, void **ppv) { return queryInterface(object(self, 0), iid, ppv); }
static uint32_t linkAddRef(void *self) { return ++object(self, 0)->refs; }
static uint32_t linkRelease(void *self) { return release(object(self, 0)); }
static HRESULT fileQueryInterface(void *self, const GUID *iid, void **ppv) { return queryInterface(object(self, 1), iid, ppv); }
static uint32_t fileAddRef(void *self) { return ++object(self, 1)->refs; }
static uint32_t fileRelease(void *self) { return release(object(self, 1)); }
static HRESULT notImplemented(void *self) { return E_NOTIMPL; }

static HRESULT setWorkingDirectory(void *self, const WCHAR *dir)
{
    set(&object(self, 0)->workingDirectory, dir, 1);
    return S_OK;
}

static HRESULT setArguments(void *self, const WCHAR *arguments)
{
    set(&object(self, 0)->arguments, arguments, 0);
    return S_OK;
}

static HRESULT setPath(void *self, const WCHAR *path)
{
    set(&object(self, 0)->path, path, 1);
    return S_OK;
}

static HRESULT save(void *self, const WCHAR *fileName, int remember)
{
    ShellLink *link = object(self, 1);
    char *name = utf8(fileName, 1);
    FILE *file = fopen(name, "w");
    free(name);
    if (!file)
        return errno == ENOENT ? PATH_NOT_FOUND : E_FAIL;
    fprintf(file, "%s\n%s\n%s\n", link->path ? link->path : "",
            link->arguments ? link->arguments : "",
            link->workingDirectory ? link->workingDirectory : "");
    return fclose(file) == 0 ? S_OK : E_FAIL;
}

/* IShellLinkW's slots in their native order: GetPath, GetIDList, SetIDList, GetDescription,
   SetDescription, GetWorkingDirectory, SetWorkingDirectory, GetArguments, SetArguments, GetHotkey,
   SetHotkey, GetShowCmd, SetShowCmd, GetIconLocation, SetIconLocation, SetRelativePath, Resolve,
   SetPath. */
static void *linkVtbl[] = {
    linkQueryInterface, linkAddRef, linkRelease,
    notImplemented, notImplemented, notImplemented, notImplemented, notImplemented,
    notImplemented, setWorkingDirectory, notImplemented, setArguments,
    notImplemented, notImplemented, notImplemented, notImplemented, notImplemented,
    notImplemented, notImplemented, notImplemented, setPath,
};

/* IPersistFile's: GetClassID, IsDirty, Load, Save, SaveCompleted, GetCurFile. */
static void *fileVtbl[] = {
    fileQueryInterface, fileAddRef, fileRelease,
    notImplemented, notImplemented, notImplemented, save, notImplemented, notImplemented,
};

HRESULT CoCreateInstance(const GUID *clsid, void *outer, uint32_t context, const GUID *iid, void **ppv)
{
    ShellLink *link;
    HRESULT result;
    if (memcmp(clsid, &CLSID_ShellLink, sizeof *clsid)) {
        *ppv = 0;
        return REGDB_E_CLASSNOTREG;
    }
    link = calloc(1, sizeof *link);
    link->linkVtbl = linkVtbl;
    link->fileVtbl = fileVtbl;
    result = queryInterface(link, iid, ppv);
    if (result != S_OK)
        free(link);
    return result;
}
