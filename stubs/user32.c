/* Stand-in for DestroyIcon of user32.dll (Windows), used by clsTreeFolder under Mono: it frees a
 * placeholder icon made by the shell32 stand-in. */
extern int GdipDisposeImage(void *image);

int DestroyIcon(void *icon)
{
    return icon && GdipDisposeImage(icon) == 0;
}
