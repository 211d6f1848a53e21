/* Stand-in for the three Kernel32.dll calls that SevenZip.vb makes (LoadLibrary, GetProcAddress,
 * FreeLibrary), for Mono on Linux. FileZipper.exe.config maps Kernel32.dll here.
 * LoadLibrary looks first where dlopen looks, then in the folder this library lies in, which is
 * the program's folder, as Windows looks there first. */
#define _GNU_SOURCE
#include <dlfcn.h>
#include <libgen.h>
#include <limits.h>
#include <stdio.h>
#include <string.h>

void *LoadLibrary(const char *name)
{
    Dl_info self;
    char here[PATH_MAX], path[PATH_MAX];
    void *module = dlopen(name, RTLD_NOW);

    if (module != NULL || strchr(name, '/') != NULL || !dladdr((void *)LoadLibrary, &self))
        return module;
    snprintf(here, sizeof here, "%s", self.dli_fname);
    snprintf(path, sizeof path, "%s/%s", dirname(here), name);
    return dlopen(path, RTLD_NOW);
}

void *GetProcAddress(void *module, const char *name)
{
    return dlsym(module, name);
}

int FreeLibrary(void *module)
{
    return dlclose(module) == 0;
}
