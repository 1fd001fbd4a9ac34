/* Stand-in for kernel32's TerminateProcess, which frmMain declares. The handle is Mono's own
   process handle, so the process is ended through the internal call that Mono's System.dll uses to
   kill a process: nonzero when it ended it, zero when it could not, as the Windows call returns. */
#include <mono/jit/jit.h>
#include <mono/metadata/debug-helpers.h>

int TerminateProcess(void *handle, unsigned int exitCode)
{
    MonoMethodDesc *desc = mono_method_desc_new("Microsoft.Win32.NativeMethods:TerminateProcess(intptr,int)", 1);
    MonoMethod *method = mono_method_desc_search_in_image(desc, mono_image_loaded("System"));
    void *args[] = { &handle, &exitCode };

    mono_method_desc_free(desc);
    return *(MonoBoolean *) mono_object_unbox(mono_runtime_invoke(method, NULL, args, NULL));
}
