/*
 * Stands in for user32.dll SendMessage (libuser32.so, mapped by the <Assembly>.config files): the message
 * goes synchronously to the target window's WndProc on its UI thread, through the managed helper
 * User32Send.dll beside this library, called with Mono's embedding API (the process is mono itself, so
 * the runtime's symbols are already loaded). hWnd 0 or a handle of no window: nothing happens, result 0.
 */
#define _GNU_SOURCE
#include <dlfcn.h>
#include <pthread.h>
#include <stdint.h>
#include <stdio.h>
#include <string.h>

#define EXPORT __attribute__((visibility("default")))

typedef struct _Mono Mono;
extern Mono *mono_domain_get(void);
extern void *mono_threads_enter_gc_unsafe_region(void **stackdata);
extern void mono_threads_exit_gc_unsafe_region(void *cookie, void **stackdata);
extern Mono *mono_domain_assembly_open(Mono *domain, const char *name);
extern Mono *mono_assembly_get_image(Mono *assembly);
extern Mono *mono_class_from_name(Mono *image, const char *name_space, const char *name);
extern Mono *mono_class_get_method_from_name(Mono *klass, const char *name, int param_count);
extern Mono *mono_runtime_invoke(Mono *method, void *obj, void **params, Mono **exc);
extern void *mono_object_unbox(Mono *obj);

static pthread_mutex_t mx = PTHREAD_MUTEX_INITIALIZER;
static Mono *last_domain, *send_method;

/* the int overloads of SendMessage leave the upper half of a 64-bit slot empty: give them their sign */
static intptr_t as_word(intptr_t v)
{
	uint64_t hi = (uint64_t)v >> 32;
	return hi == 0 || hi == 0xFFFFFFFFu ? (intptr_t)(int32_t)v : v;
}

static Mono *helper(Mono *domain)
{
	Dl_info di;
	char path[1024], *slash;
	Mono *a, *c;
	pthread_mutex_lock(&mx);
	if (domain != last_domain) {
		send_method = NULL;
		if (dladdr((void *)helper, &di) && di.dli_fname && strlen(di.dli_fname) < sizeof path - 20) {
			strcpy(path, di.dli_fname);
			slash = strrchr(path, '/');
			strcpy(slash ? slash + 1 : path, "User32Send.dll");
			if ((a = mono_domain_assembly_open(domain, path)) && (c = mono_class_from_name(mono_assembly_get_image(a), "", "User32Send")))
				send_method = mono_class_get_method_from_name(c, "Send", 4);
		}
		if (!send_method) fprintf(stderr, "user32 stand-in: User32Send.dll not usable\n");
		last_domain = domain;
	}
	pthread_mutex_unlock(&mx);
	return send_method;
}

EXPORT intptr_t SendMessage(intptr_t hwnd, int msg, intptr_t wp, intptr_t lp)
{
	Mono *domain, *m, *exc = NULL, *r = NULL;
	void *args[4], *stackdata, *cookie;
	intptr_t ret = 0;
	hwnd = as_word(hwnd); wp = as_word(wp); lp = as_word(lp);
	if (hwnd == 0 || !(domain = mono_domain_get())) return 0;
	/* the caller is a managed thread inside a P/Invoke (GC-safe): the runtime is entered as managed code would be */
	cookie = mono_threads_enter_gc_unsafe_region(&stackdata);
	if ((m = helper(domain))) {
		args[0] = &hwnd; args[1] = &msg; args[2] = &wp; args[3] = &lp;
		r = mono_runtime_invoke(m, NULL, args, &exc);
		if (r && !exc) ret = *(intptr_t *)mono_object_unbox(r);
	}
	mono_threads_exit_gc_unsafe_region(cookie, &stackdata);
	return ret;
}
