/*
 * Stand-in de l'association « URL -> navigateur » du shell Windows, pour ZENBENO sous Mono 6.8.
 *
 * Process.Start(url) passe par ShellExecute : Mono cherche d'abord l'adresse comme un programme
 * (dossier courant puis PATH) et, faute de le trouver, ne lance jamais xdg-open (il rend l'échec
 * de la première recherche). Chargée par LD_PRELOAD, cette bibliothèque fait trouver toute
 * adresse http(s) comme un programme (access, stat), puis remplace son lancement par « xdg-open adresse », qui
 * ouvre le navigateur par défaut ($BROWSER).
 */
#define _GNU_SOURCE
#include <dlfcn.h>
#include <string.h>
#include <unistd.h>
#include <sys/stat.h>

/* L'adresse collée par Mono derrière un dossier : « /dossier/https://hôte/chemin ». */
static const char *adresse(const char *chemin)
{
    const char *u = strstr(chemin, "/https://");
    if (u == NULL)
        u = strstr(chemin, "/http://");
    return u ? u + 1 : NULL;
}

int access(const char *chemin, int mode)
{
    static int (*vrai)(const char *, int);
    if (vrai == NULL)
        vrai = (int (*)(const char *, int))dlsym(RTLD_NEXT, "access");
    if ((mode & X_OK) && adresse(chemin) != NULL)
        return 0;
    return vrai(chemin, mode);
}

/* L'adresse se présente comme un fichier exécutable ordinaire. */
static int fichier_url(struct stat *st)
{
    memset(st, 0, sizeof *st);
    st->st_mode = S_IFREG | 0755;
    return 0;
}

int stat(const char *chemin, struct stat *st)
{
    static int (*vrai)(const char *, struct stat *);
    if (vrai == NULL)
        vrai = (int (*)(const char *, struct stat *))dlsym(RTLD_NEXT, "stat");
    return adresse(chemin) != NULL ? fichier_url(st) : vrai(chemin, st);
}

int stat64(const char *chemin, struct stat64 *st)
{
    static int (*vrai)(const char *, struct stat64 *);
    if (vrai == NULL)
        vrai = (int (*)(const char *, struct stat64 *))dlsym(RTLD_NEXT, "stat64");
    return adresse(chemin) != NULL ? fichier_url((struct stat *)st) : vrai(chemin, st);
}

int execve(const char *chemin, char *const argv[], char *const envp[])
{
    static int (*vrai)(const char *, char *const[], char *const[]);
    if (vrai == NULL)
        vrai = (int (*)(const char *, char *const[], char *const[]))dlsym(RTLD_NEXT, "execve");
    const char *url = adresse(chemin);
    if (url != NULL) {
        char *const args[] = {"xdg-open", (char *)url, NULL};
        return execvpe("xdg-open", args, envp);
    }
    return vrai(chemin, argv, envp);
}
