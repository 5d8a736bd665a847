/*
 * Stand-in for the Windows shell link COM object (CLSID 00021401-0000-0000-C000-000000000046),
 * which does not exist outside Windows. Mono creates COM objects by calling CoCreateInstance in a
 * library named ole32: built as libole32.so and put on LD_LIBRARY_PATH, this one answers that call.
 * The object answers IUnknown, IShellLinkA and IPersistFile, with the slots in the order of
 * LClientManager.Util.IShellLinkA / IPersistFile. It keeps what the Set methods are given;
 * IPersistFile.Save writes them to the link file as plain "key=value" lines and Load reads them
 * back. Every other slot answers E_NOTIMPL.
 * Build: gcc -shared -fPIC -o libole32.so ole32.c
 */
#include <stdio.h>
#include <stdlib.h>
#include <string.h>
#include <stdint.h>

typedef int32_t HRESULT;
typedef struct { uint32_t d1; uint16_t d2, d3; uint8_t d4[8]; } GUID;

#define S_OK 0
#define E_NOINTERFACE ((HRESULT)0x80004002)
#define E_NOTIMPL ((HRESULT)0x80004001)
#define E_FAIL ((HRESULT)0x80004005)
#define FIELD_LEN 1024

static const GUID IID_IUnknown = {0x00000000, 0, 0, {0xC0, 0, 0, 0, 0, 0, 0, 0x46}};
static const GUID IID_IShellLinkA = {0x000214EE, 0, 0, {0xC0, 0, 0, 0, 0, 0, 0, 0x46}};
static const GUID IID_IPersistFile = {0x0000010B, 0, 0, {0xC0, 0, 0, 0, 0, 0, 0, 0x46}};
static const GUID CLSID_ShellLink = {0x00021401, 0, 0, {0xC0, 0, 0, 0, 0, 0, 0, 0x46}};

typedef struct {
    void **link_vtbl;    /* IShellLinkA (and IUnknown) */
    void **persist_vtbl; /* IPersistFile */
    int refs;
    char path[FIELD_LEN], workdir[FIELD_LEN], icon[FIELD_LEN], description[FIELD_LEN];
    int icon_index, show_cmd;
} ShellLink;

static ShellLink *from_link(void *self) { return (ShellLink *)self; }
static ShellLink *from_persist(void *self) { return (ShellLink *)((char *)self - sizeof(void *)); }

static HRESULT query(ShellLink *obj, const GUID *riid, void **ppv) {
    if (!memcmp(riid, &IID_IUnknown, sizeof(GUID)) || !memcmp(riid, &IID_IShellLinkA, sizeof(GUID)))
        *ppv = &obj->link_vtbl;
    else if (!memcmp(riid, &IID_IPersistFile, sizeof(GUID)))
        *ppv = &obj->persist_vtbl;
    else {
        *ppv = NULL;
        return E_NOINTERFACE;
    }
    obj->refs++;
    return S_OK;
}

static uint32_t release(ShellLink *obj) {
    int refs = --obj->refs;
    if (refs == 0) free(obj);
    return refs;
}

static void copy_in(char *field, const char *value) {
    snprintf(field, FIELD_LEN, "%s", value ? value : "");
}

static HRESULT copy_out(char *buf, int cch, const char *field) {
    if (cch <= 0) return E_FAIL;
    snprintf(buf, cch, "%s", field);
    return S_OK;
}

/* UTF-16 file name to a UTF-8 path with "/" separators */
static void file_name(const uint16_t *name, char *out, size_t size) {
    size_t n = 0;
    for (; *name && n + 4 < size; name++) {
        uint32_t c = *name;
        if (c >= 0xD800 && c < 0xDC00 && name[1] >= 0xDC00 && name[1] < 0xE000)
            c = 0x10000 + ((c - 0xD800) << 10) + (*++name - 0xDC00);
        if (c == '\\') c = '/';
        if (c < 0x80) out[n++] = (char)c;
        else if (c < 0x800) { out[n++] = 0xC0 | (c >> 6); out[n++] = 0x80 | (c & 0x3F); }
        else if (c < 0x10000) { out[n++] = 0xE0 | (c >> 12); out[n++] = 0x80 | ((c >> 6) & 0x3F); out[n++] = 0x80 | (c & 0x3F); }
        else { out[n++] = 0xF0 | (c >> 18); out[n++] = 0x80 | ((c >> 12) & 0x3F); out[n++] = 0x80 | ((c >> 6) & 0x3F); out[n++] = 0x80 | (c & 0x3F); }
    }
    out[n] = 0;
}

/* IShellLinkA */
static HRESULT link_QueryInterface(void *self, const GUID *riid, void **ppv) { return query(from_link(self), riid, ppv); }
static uint32_t link_AddRef(void *self) { return ++from_link(self)->refs; }
static uint32_t link_Release(void *self) { return release(from_link(self)); }
static HRESULT not_implemented(void) { return E_NOTIMPL; }
static HRESULT link_SetDescription(void *self, const char *v) { copy_in(from_link(self)->description, v); return S_OK; }
static HRESULT link_GetWorkingDirectory(void *self, char *buf, int cch) { return copy_out(buf, cch, from_link(self)->workdir); }
static HRESULT link_SetWorkingDirectory(void *self, const char *v) { copy_in(from_link(self)->workdir, v); return S_OK; }
static HRESULT link_SetShowCmd(void *self, int cmd) { from_link(self)->show_cmd = cmd; return S_OK; }
static HRESULT link_SetIconLocation(void *self, const char *v, int index) {
    copy_in(from_link(self)->icon, v);
    from_link(self)->icon_index = index;
    return S_OK;
}
static HRESULT link_SetPath(void *self, const char *v) { copy_in(from_link(self)->path, v); return S_OK; }

static void *link_vtbl[] = {
    link_QueryInterface, link_AddRef, link_Release,
    not_implemented,          /* GetPath */
    not_implemented,          /* GetIDList */
    not_implemented,          /* SetIDList */
    not_implemented,          /* GetDescription */
    link_SetDescription,
    link_GetWorkingDirectory,
    link_SetWorkingDirectory,
    not_implemented,          /* GetArguments */
    not_implemented,          /* SetArguments */
    not_implemented,          /* GetHotkey */
    not_implemented,          /* SetHotkey */
    not_implemented,          /* GetShowCmd */
    link_SetShowCmd,
    not_implemented,          /* GetIconLocation */
    link_SetIconLocation,
    not_implemented,          /* SetRelativePath */
    not_implemented,          /* Resolve */
    link_SetPath,
};

/* IPersistFile */
static HRESULT persist_QueryInterface(void *self, const GUID *riid, void **ppv) { return query(from_persist(self), riid, ppv); }
static uint32_t persist_AddRef(void *self) { return ++from_persist(self)->refs; }
static uint32_t persist_Release(void *self) { return release(from_persist(self)); }

static HRESULT persist_Load(void *self, const uint16_t *name, int mode) {
    ShellLink *obj = from_persist(self);
    char path[4096], line[FIELD_LEN + 16];
    file_name(name, path, sizeof path);
    FILE *f = fopen(path, "r");
    if (!f) return E_FAIL;
    while (fgets(line, sizeof line, f)) {
        line[strcspn(line, "\n")] = 0;
        char *value = strchr(line, '=');
        if (!value) continue;
        *value++ = 0;
        if (!strcmp(line, "path")) copy_in(obj->path, value);
        else if (!strcmp(line, "workdir")) copy_in(obj->workdir, value);
        else if (!strcmp(line, "icon")) copy_in(obj->icon, value);
        else if (!strcmp(line, "iconindex")) obj->icon_index = atoi(value);
        else if (!strcmp(line, "description")) copy_in(obj->description, value);
        else if (!strcmp(line, "showcmd")) obj->show_cmd = atoi(value);
    }
    fclose(f);
    return S_OK;
}

static HRESULT persist_Save(void *self, const uint16_t *name, int remember) {
    ShellLink *obj = from_persist(self);
    char path[4096];
    file_name(name, path, sizeof path);
    FILE *f = fopen(path, "w");
    if (!f) return E_FAIL;
    fprintf(f, "path=%s\nworkdir=%s\nicon=%s\niconindex=%d\ndescription=%s\nshowcmd=%d\n",
            obj->path, obj->workdir, obj->icon, obj->icon_index, obj->description, obj->show_cmd);
    fclose(f);
    return S_OK;
}

static void *persist_vtbl[] = {
    persist_QueryInterface, persist_AddRef, persist_Release,
    not_implemented,          /* GetClassID */
    not_implemented,          /* IsDirty */
    persist_Load,
    persist_Save,
    not_implemented,          /* SaveCompleted */
    not_implemented,          /* GetCurFile */
};

HRESULT CoCreateInstance(const GUID *rclsid, void *outer, uint32_t context, const GUID *riid, void **ppv) {
    if (memcmp(rclsid, &CLSID_ShellLink, sizeof(GUID))) {
        *ppv = NULL;
        return E_NOINTERFACE;
    }
    ShellLink *obj = calloc(1, sizeof(ShellLink));
    obj->link_vtbl = link_vtbl;
    obj->persist_vtbl = persist_vtbl;
    HRESULT hr = query(obj, riid, ppv);
    if (hr != S_OK) free(obj);
    return hr;
}
