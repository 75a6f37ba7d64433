/* Stand-in for user32.dll's MoveWindow, which the launcher calls to grow and shrink its window.
   Built as libuser32.so beside Launcher.exe. It sets the bounds of the Windows Forms control
   behind the handle through the embedding functions that the mono runtime exports. */
#include <stddef.h>

void *mono_assembly_load_with_partial_name(const char *name, int *status);
void *mono_assembly_get_image(void *assembly);
void *mono_method_desc_new(const char *name, int include_namespace);
void *mono_method_desc_search_in_image(void *desc, void *image);
void *mono_runtime_invoke(void *method, void *target, void **arguments, void **exception);

static void *forms_method(const char *name)
{
    void *image = mono_assembly_get_image(mono_assembly_load_with_partial_name("System.Windows.Forms", NULL));
    return mono_method_desc_search_in_image(mono_method_desc_new(name, 1), image);
}

int MoveWindow(void *window, int x, int y, int width, int height, int repaint)
{
    static void *from_handle, *set_bounds;
    if (!from_handle) {
        from_handle = forms_method("System.Windows.Forms.Control:FromHandle(intptr)");
        set_bounds = forms_method("System.Windows.Forms.Control:SetBounds(int,int,int,int)");
    }
    void *handle[] = {&window};
    void *control = mono_runtime_invoke(from_handle, NULL, handle, NULL);
    if (!control) return 0;
    void *bounds[] = {&x, &y, &width, &height};
    mono_runtime_invoke(set_bounds, control, bounds, NULL);
    (void)repaint;
    return 1;
}
