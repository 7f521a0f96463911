/*
 * Stand-in for the phone's native libraries coredll.dll, aygshell.dll, \Windows\Macromedia\flash.dll
 * and \Windows\IEActiveX.dll. One file built four times (libcoredll.so, libaygshell.so, libflash.so,
 * libIEActiveX.so); each build passes LIBRARY and, for the ActiveX ones, DEVICE_PATH. Every export
 * hands over to the Visual Basic stand-in (Phone.exe, beside this library) inside the program's own
 * process through Mono's embedding API, so its registry writes share the program's registry cache.
 */
#define _GNU_SOURCE
#include <dlfcn.h>
#include <stdint.h>
#include <stdio.h>
#include <stdlib.h>
#include <string.h>

/* Mono's embedding API, exported by the running mono; declared here so no headers are needed. */
typedef void MonoDomain, MonoAssembly, MonoImage, MonoClass, MonoMethod, MonoObject, MonoString;
MonoDomain *mono_domain_get(void);
void *mono_thread_attach(MonoDomain *domain);
MonoAssembly *mono_domain_assembly_open(MonoDomain *domain, const char *name);
MonoImage *mono_assembly_get_image(MonoAssembly *assembly);
MonoClass *mono_class_from_name(MonoImage *image, const char *name_space, const char *name);
MonoMethod *mono_class_get_method_from_name(MonoClass *klass, const char *name, int param_count);
MonoObject *mono_runtime_invoke(MonoMethod *method, void *obj, void **params, MonoObject **exc);
MonoString *mono_string_new(MonoDomain *domain, const char *text);
void *mono_object_unbox(MonoObject *obj);
uint16_t *mono_string_chars(MonoString *s);
int mono_string_length(MonoString *s);

/* Calls the shared method Phone.Device.<name> of the VB stand-in in the current domain. */
static MonoObject *call(const char *name, void **args, int nargs)
{
    MonoDomain *domain = mono_domain_get();
    Dl_info info;
    char path[4096];
    MonoObject *exc = NULL, *result;

    mono_thread_attach(domain);
    dladdr((void *)call, &info);
    snprintf(path, sizeof path, "%s", info.dli_fname);
    strcpy(strrchr(path, '/') + 1, "Phone.exe");
    MonoAssembly *assembly = mono_domain_assembly_open(domain, path);
    if (!assembly) {
        fprintf(stderr, "device stand-in: cannot open %s\n", path);
        return NULL;
    }
    MonoClass *klass = mono_class_from_name(mono_assembly_get_image(assembly), "Phone", "Device");
    MonoMethod *method = mono_class_get_method_from_name(klass, name, nargs);
    result = mono_runtime_invoke(method, NULL, args, &exc);
    if (exc) {
        fprintf(stderr, "device stand-in: %s failed\n", name);
        return NULL;
    }
    return result;
}

#if defined(LIBRARY_coredll)

#define IOCTL_HAL_REBOOT 0x101003C

int KernelIoControl(uint32_t code, void *in, int inSize, void *out, int outSize, int *returned)
{
    if (code != IOCTL_HAL_REBOOT)
        return 0;
    MonoObject *done = call("SoftReset", NULL, 0);
    return done ? *(uint8_t *)mono_object_unbox(done) : 0;
}

/* Releases what DMProcessConfigXML allocated with malloc. */
void free(void *ptr)
{
    static void (*libc_free)(void *);
    if (!libc_free)
        libc_free = (void (*)(void *))dlsym(RTLD_NEXT, "free");
    libc_free(ptr);
}

#elif defined(LIBRARY_aygshell)

/* Applies a wap-provisioningdoc; the processed document comes back as malloc'd UTF-16. */
uint32_t DMProcessConfigXML(const char *xmlIn, uint32_t flag, uint16_t **xmlOut)
{
    MonoString *out = NULL;
    void *args[] = { mono_string_new(mono_domain_get(), xmlIn), &out };
    MonoObject *hr = call("DMProcessConfigXML", args, 2);

    *xmlOut = NULL;
    if (out) {
        int length = mono_string_length(out);
        *xmlOut = malloc((length + 1) * sizeof(uint16_t));
        memcpy(*xmlOut, mono_string_chars(out), length * sizeof(uint16_t));
        (*xmlOut)[length] = 0;
    }
    return hr ? *(uint32_t *)mono_object_unbox(hr) : 0x80004005;
}

#elif defined(LIBRARY_flash) || defined(LIBRARY_IEActiveX)

static int server(const char *name)
{
    void *args[] = { mono_string_new(mono_domain_get(), DEVICE_PATH) };
    MonoObject *hr = call(name, args, 1);
    return hr ? *(int32_t *)mono_object_unbox(hr) : -1;
}

int DllRegisterServer(void) { return server("DllRegisterServer"); }
int DllUnregisterServer(void) { return server("DllUnregisterServer"); }

#endif
