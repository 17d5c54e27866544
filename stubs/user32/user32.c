/* Stand-in for user32's SetParent, which Mono on Linux lacks. It hands the call to Mono's own
   Windows Forms driver, System.Windows.Forms.XplatUI.SetParent (internal), through the embedding
   functions that the running mono process exports. */
extern void *mono_image_loaded(const char *name);
extern void *mono_class_from_name(void *image, const char *name_space, const char *name);
extern void *mono_class_get_method_from_name(void *klass, const char *name, int param_count);
extern void *mono_runtime_invoke(void *method, void *obj, void **params, void **exc);
extern void *mono_object_unbox(void *obj);

void *SetParent(void *hWndChild, void *hWndNewParent)
{
    void *image = mono_image_loaded("System.Windows.Forms");
    void *xplatui = mono_class_from_name(image, "System.Windows.Forms", "XplatUI");
    void *method = mono_class_get_method_from_name(xplatui, "SetParent", 2);
    void *args[] = { &hWndChild, &hWndNewParent };
    return *(void **)mono_object_unbox(mono_runtime_invoke(method, 0, args, 0));
}
