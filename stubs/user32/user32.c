/*
 * Stands in for the Windows DLLs user32.dll and gdi32.dll (the functions the program calls).
 * Each export forwards to a Shared method of Win32Forms.User32 or Win32Forms.Gdi32 in
 * Win32Forms.dll, which lies beside this library and answers from the Windows Forms state of the
 * same process. The Mono embedding API symbols come from the running mono.
 */
#define _GNU_SOURCE
#include <dlfcn.h>
#include <limits.h>
#include <stdint.h>
#include <string.h>
#include <mono/jit/jit.h>
#include <mono/metadata/assembly.h>
#include <mono/metadata/class.h>
#include <mono/metadata/object.h>

typedef struct { int32_t x, y; } POINT;
typedef struct { int32_t left, top, right, bottom; } RECT;

/* The named method of Win32Forms.<className>, loaded from Win32Forms.dll beside this library. */
static MonoMethod *find_method(const char *className, const char *name, int paramCount)
{
	static MonoImage *image;
	if (image == NULL) {
		Dl_info info;
		char path[PATH_MAX];
		if (!dladdr((void *)find_method, &info))
			return NULL;
		const char *slash = strrchr(info.dli_fname, '/');
		size_t length = slash == NULL ? 0 : (size_t)(slash - info.dli_fname + 1);
		if (length + sizeof("Win32Forms.dll") > sizeof(path))
			return NULL;
		memcpy(path, info.dli_fname, length);
		strcpy(path + length, "Win32Forms.dll");
		MonoAssembly *assembly = mono_domain_assembly_open(mono_domain_get(), path);
		if (assembly == NULL)
			return NULL;
		image = mono_assembly_get_image(assembly);
	}
	MonoClass *klass = mono_class_from_name(image, "Win32Forms", className);
	return klass == NULL ? NULL : mono_class_get_method_from_name(klass, name, paramCount);
}

/* Runs the method; the unboxed result, or NULL when the method is missing or throws. */
static void *invoke(const char *className, const char *name, int paramCount, void **args)
{
	MonoObject *exception = NULL;
	MonoMethod *method = find_method(className, name, paramCount);
	if (method == NULL)
		return NULL;
	MonoObject *result = mono_runtime_invoke(method, NULL, args, &exception);
	return exception != NULL || result == NULL ? NULL : mono_object_unbox(result);
}

static MonoString *to_string(const char *text)
{
	return text == NULL ? NULL : mono_string_new(mono_domain_get(), text);
}

static intptr_t as_handle(void *result) { return result == NULL ? 0 : *(intptr_t *)result; }
static int32_t as_bool(void *result) { return result != NULL && *(MonoBoolean *)result; }
static int32_t as_int(void *result) { return result == NULL ? 0 : *(int32_t *)result; }

intptr_t GetForegroundWindow(void)
{
	return as_handle(invoke("User32", "GetForegroundWindow", 0, NULL));
}

intptr_t FindWindow(const char *className, const char *windowName)
{
	void *args[] = { to_string(className), to_string(windowName) };
	return as_handle(invoke("User32", "FindWindow", 2, args));
}

int32_t SetForegroundWindow(intptr_t hWnd)
{
	void *args[] = { &hWnd };
	return as_bool(invoke("User32", "SetForegroundWindow", 1, args));
}

intptr_t SetCapture(intptr_t hWnd)
{
	void *args[] = { &hWnd };
	return as_handle(invoke("User32", "SetCapture", 1, args));
}

int32_t IsIconic(intptr_t hWnd)
{
	void *args[] = { &hWnd };
	return as_bool(invoke("User32", "IsIconic", 1, args));
}

int32_t ShowWindow(intptr_t hWnd, int32_t nCmdShow)
{
	void *args[] = { &hWnd, &nCmdShow };
	return as_bool(invoke("User32", "ShowWindow", 2, args));
}

intptr_t SendMessage(intptr_t hWnd, int32_t msg, intptr_t wParam, intptr_t lParam)
{
	void *args[] = { &hWnd, &msg, &wParam, &lParam };
	return as_handle(invoke("User32", "SendMessage", 4, args));
}

int32_t GetCaretPos(POINT *point)
{
	void *args[] = { &point->x, &point->y };
	return as_bool(invoke("User32", "GetCaretPos", 2, args));
}

int32_t SetCaretPos(int32_t x, int32_t y)
{
	void *args[] = { &x, &y };
	return as_bool(invoke("User32", "SetCaretPos", 2, args));
}

int32_t DrawText(intptr_t hDC, const char *text, int32_t count, RECT *rect, int32_t format)
{
	void *args[] = { &hDC, to_string(text), &count, &rect->left, &rect->top, &rect->right, &rect->bottom, &format };
	return as_int(invoke("User32", "DrawText", 8, args));
}

intptr_t SelectObject(intptr_t hDC, intptr_t hObject)
{
	void *args[] = { &hDC, &hObject };
	return as_handle(invoke("Gdi32", "SelectObject", 2, args));
}

int32_t DeleteObject(intptr_t hObject)
{
	void *args[] = { &hObject };
	return as_bool(invoke("Gdi32", "DeleteObject", 1, args));
}
