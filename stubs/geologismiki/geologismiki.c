/*
 * Stand-in for geologismiki.dll, the CPT converter library of another maker, which the program calls in
 * MOD_ImportCPT.ImportFile through
 *     Declare Sub ExportCPTLog Lib "geologismiki.dll" (ByRef OutputPath As String, ByRef InputFile As String,
 *                                                       ByVal AutoSelect As Boolean)
 * (the Ansi ByRef Strings, marshalled as LPStr, arrive as char**, *InputFile NULL for Nothing; the Boolean as a
 * 4-byte int). Built with gcc into a shared library
 * named geologismiki.dll beside NORNETO.exe (see README.md).
 *
 * Input: raw CPT files (*.cpt), plain text, one reading a line: depth z (m), cone resistance qc (MPa), sleeve
 * friction fs (kPa), separated by blanks, tabs, commas or semicolons; blank lines are passed over. With an
 * InputFile it converts that file; without one it converts every *.cpt file in OutputPath's folder (by name),
 * one log per file, named after it. A file holding a line that is not three numbers is refused whole: no log
 * is written for it and its name and line number go to stderr (the program lists only the logs it reads).
 *
 * Output: the XML file that ReadXMLcpt reads, at OutputPath (written, with an empty CPT_Logs root, even when
 * no log was read). Units "SI". Each log is cut into samples of 1 m (sample k covers k to k+1 m; depths
 * without readings give no sample). Per sample, from its readings (qt is taken as qc: the files hold no pore
 * pressure), with pa = 100 kPa and gamma_w = 9.81 kN/m3:
 *   MeanQt, StdDevQt (MPa), MeanFriction, StdDevFriction (kPa): mean and population standard deviation.
 *   friction ratio Rf = 100 fs / (1000 qt) (%), held within 0.1 to 10 %, and qt / pa held at 1 or more.
 *   MeanIc (SBT index, Robertson 2010) = sqrt((3.47 - log10(qt/pa))^2 + (log10(Rf) + 1.22)^2).
 *   SBTn and SBTnDescription: the zone of Ic (< 1.31: 7, < 2.05: 6, < 2.60: 5, < 2.95: 4, < 3.60: 3, else 2).
 *   MeanGamma (kN/m3, Robertson and Cabal 2010) = gamma_w (0.27 log10(Rf) + 0.36 log10(qt/pa) + 1.236).
 *   sigma_v0 (kPa) at the sample's mid depth: the sum of gamma times thickness from the surface; with no
 *   water level in the file the effective stress is taken equal to it.
 *   MeanN60 = (qt/pa) / 10^(1.1268 - 0.2817 Ic) (Robertson 2012).
 *   MeanEs (MPa) = 0.015 10^(0.55 Ic + 1.68) (qt - sigma_v0) (Robertson 2009).
 *   Ic < 2.60 (sands): MeanPhi (deg) = 17.6 + 11 log10((qt/pa) / sqrt(sigma_v0/pa)) (Kulhawy and Mayne 1990),
 *   MeanSu = 0. Ic >= 2.60 (clays): MeanSu (kPa) = (qt - sigma_v0) / 14 (Nkt = 14), MeanPhi = 0.
 * Fields it cannot derive (GWT, Color, the other standard deviations, Ksbt, Dr, M, G0, Su ratio, OCR) are 0.
 */
#include <stdio.h>
#include <stdlib.h>
#include <string.h>
#include <strings.h>
#include <math.h>
#include <dirent.h>

typedef struct { double z, qc, fs; } Reading;

static const double PA = 100.0, GAMMA_W = 9.81;

static void ToLocalPath(char *p)
{
#ifndef _WIN32
    for (; *p; p++) if (*p == '\\') *p = '/';
#endif
}

/* Reads a raw CPT file; returns the number of readings, or -1 when the file cannot be read or a line is not
   three numbers. */
static int ReadCpt(const char *file, Reading **out)
{
    FILE *f = fopen(file, "r");
    char line[512];
    int n = 0, size = 0, lineNo = 0;
    Reading *r = NULL;
    if (!f) { fprintf(stderr, "geologismiki: cannot open %s\n", file); return -1; }
    while (fgets(line, sizeof line, f)) {
        char *p = line, *end;
        double v[3];
        int k;
        lineNo++;
        if (strspn(line, " \t\r\n") == strlen(line)) continue;
        for (k = 0; k < 3; k++) {
            while (*p == ' ' || *p == '\t' || *p == ',' || *p == ';') p++;
            v[k] = strtod(p, &end);
            if (end == p) break;
            p = end;
        }
        while (*p == ' ' || *p == '\t' || *p == '\r' || *p == '\n') p++;
        if (k < 3 || *p != '\0') {
            fprintf(stderr, "geologismiki: %s line %d is not depth, qc, fs; the file is not converted\n", file, lineNo);
            fclose(f);
            free(r);
            return -1;
        }
        if (n == size) { size = size ? 2 * size : 64; r = realloc(r, size * sizeof *r); }
        r[n].z = v[0]; r[n].qc = v[1]; r[n].fs = v[2];
        n++;
    }
    fclose(f);
    *out = r;
    return n;
}

static double Clamp(double v, double lo, double hi) { return v < lo ? lo : (v > hi ? hi : v); }

static const char *SbtDescription(int zone)
{
    switch (zone) {
    case 7: return "Gravelly sand to dense sand";
    case 6: return "Sands: clean sand to silty sand";
    case 5: return "Sand mixtures: silty sand to sandy silt";
    case 4: return "Silt mixtures: clayey silt to silty clay";
    case 3: return "Clays: silty clay to clay";
    default: return "Organic soils: clay";
    }
}

/* Writes one log (the samples of the readings r) to the XML file. */
static void WriteLog(FILE *x, const char *name, const Reading *r, int n)
{
    double zMax = 0, sigmaEnd = 0, prevEnd = 0;
    int nTop = 0, nBottom = 0, k, i, samples = 0;
    const char *c;
    for (i = 0; i < n; i++) if (r[i].z > zMax) zMax = r[i].z;
    nBottom = (int)floor(zMax);
    for (k = nTop; k <= nBottom; k++)
        for (i = 0; i < n; i++)
            if (r[i].z >= k && (r[i].z < k + 1 || (k == nBottom && r[i].z <= k + 1))) { samples++; break; }
    fprintf(x, "  <CPT_Log File=\"");
    for (c = name; *c; c++) {
        if (*c == '&') fputs("&amp;", x); else if (*c == '<') fputs("&lt;", x);
        else if (*c == '"') fputs("&quot;", x); else fputc(*c, x);
    }
    fprintf(x, "\">\n    <Number_of_Samples>%d</Number_of_Samples>\n    <Test_Depth>%.3f</Test_Depth>\n"
               "    <GWT>0</GWT>\n    <Units>SI</Units>\n", samples, zMax);
    for (k = nTop; k <= nBottom; k++) {
        double sq = 0, sf = 0, sq2 = 0, sf2 = 0, m = 0, qt, fs, sdq, sdf, rf, qn, ic, gamma, mid, sigma, es, n60, phi, su;
        int zone;
        for (i = 0; i < n; i++)
            if (r[i].z >= k && (r[i].z < k + 1 || (k == nBottom && r[i].z <= k + 1))) {
                sq += r[i].qc; sf += r[i].fs; sq2 += r[i].qc * r[i].qc; sf2 += r[i].fs * r[i].fs; m++;
            }
        if (m == 0) continue;
        qt = sq / m; fs = sf / m;
        sdq = sqrt(fabs(sq2 / m - qt * qt)); sdf = sqrt(fabs(sf2 / m - fs * fs));
        rf = Clamp(100.0 * fs / (1000.0 * qt), 0.1, 10.0);
        qn = qt * 1000.0 / PA; if (qn < 1.0) qn = 1.0;
        ic = sqrt(pow(3.47 - log10(qn), 2) + pow(log10(rf) + 1.22, 2));
        zone = ic < 1.31 ? 7 : ic < 2.05 ? 6 : ic < 2.60 ? 5 : ic < 2.95 ? 4 : ic < 3.60 ? 3 : 2;
        gamma = GAMMA_W * (0.27 * log10(rf) + 0.36 * log10(qn) + 1.236);
        mid = k + 0.5;
        sigma = sigmaEnd + gamma * (mid - prevEnd);
        sigmaEnd = sigma + gamma * 0.5;
        prevEnd = k + 1;
        n60 = qn / pow(10.0, 1.1268 - 0.2817 * ic);
        es = 0.015 * pow(10.0, 0.55 * ic + 1.68) * (qt - sigma / 1000.0);
        if (ic < 2.60) { phi = 17.6 + 11.0 * log10(qn / sqrt(sigma / PA)); su = 0; }
        else { su = (1000.0 * qt - sigma) / 14.0; phi = 0; }
        fprintf(x, "    <Sample>\n      <StartDepth>%d</StartDepth>\n      <EndDepth>%d</EndDepth>\n      <Color>0</Color>\n"
                   "      <MeanQt>%.4f</MeanQt>\n      <StdDevQt>%.4f</StdDevQt>\n"
                   "      <MeanFriction>%.3f</MeanFriction>\n      <StdDevFriction>%.3f</StdDevFriction>\n"
                   "      <MeanIc>%.3f</MeanIc>\n      <SBTn>%d</SBTn>\n      <SBTnDescription>%s</SBTnDescription>\n"
                   "      <MeanKsbt>0</MeanKsbt>\n      <StdDevKsbt>0</StdDevKsbt>\n"
                   "      <MeanN60>%.2f</MeanN60>\n      <StdDevN60>0</StdDevN60>\n"
                   "      <MeanEs>%.3f</MeanEs>\n      <StdDevEs>0</StdDevEs>\n"
                   "      <MeanDr>0</MeanDr>\n      <StdDevDr>0</StdDevDr>\n"
                   "      <MeanPhi>%.2f</MeanPhi>\n      <StdDevPhi>0</StdDevPhi>\n"
                   "      <MeanM>0</MeanM>\n      <StdDevM>0</StdDevM>\n      <MeanG0>0</MeanG0>\n      <StdDevG0>0</StdDevG0>\n"
                   "      <MeanSu>%.2f</MeanSu>\n      <StdDevSu>0</StdDevSu>\n"
                   "      <MeanSuRatio>0</MeanSuRatio>\n      <StdDevSuRatio>0</StdDevSuRatio>\n"
                   "      <MeanOCR>0</MeanOCR>\n      <StdDevOCR>0</StdDevOCR>\n"
                   "      <MeanGamma>%.2f</MeanGamma>\n      <StdDevGamma>0</StdDevGamma>\n    </Sample>\n",
                k, k + 1, qt, sdq, fs, sdf, ic, zone, SbtDescription(zone), n60, es, phi, su, gamma);
    }
    fprintf(x, "  </CPT_Log>\n");
}

static int CompareNames(const void *a, const void *b) { return strcmp(*(char *const *)a, *(char *const *)b); }

/* Converts one raw CPT file into a log of the XML file; a refused file writes nothing. */
static void ConvertFile(FILE *x, const char *path)
{
    Reading *r = NULL;
    const char *name = strrchr(path, '/');
    char log[256];
    int n = ReadCpt(path, &r);
    if (n <= 0) { free(r); return; }
    snprintf(log, sizeof log, "%s", name ? name + 1 : path);
    if (strrchr(log, '.')) *strrchr(log, '.') = '\0';
    WriteLog(x, log, r, n);
    free(r);
}

void ExportCPTLog(char **OutputPath, char **InputFile, int AutoSelect)
{
    char output[4096], folder[4096], path[8192];
    FILE *x;
    char *slash;
    (void)AutoSelect;
    if (OutputPath == NULL || *OutputPath == NULL) return;
    snprintf(output, sizeof output, "%s", *OutputPath);
    ToLocalPath(output);
    x = fopen(output, "w");
    if (!x) { fprintf(stderr, "geologismiki: cannot write %s\n", output); return; }
    fprintf(x, "<?xml version=\"1.0\" encoding=\"utf-8\"?>\n<CPT_Logs>\n");
    if (InputFile != NULL && *InputFile != NULL && **InputFile != '\0') {
        snprintf(path, sizeof path, "%s", *InputFile);
        ToLocalPath(path);
        ConvertFile(x, path);
    } else {
        DIR *d;
        struct dirent *e;
        char **names = NULL;
        int count = 0, i;
        snprintf(folder, sizeof folder, "%s", output);
        slash = strrchr(folder, '/');
        if (slash) *slash = '\0'; else strcpy(folder, ".");
        d = opendir(folder);
        while (d && (e = readdir(d)) != NULL) {
            size_t len = strlen(e->d_name);
            if (len > 4 && strcasecmp(e->d_name + len - 4, ".cpt") == 0) {
                names = realloc(names, (count + 1) * sizeof *names);
                names[count++] = strdup(e->d_name);
            }
        }
        if (d) closedir(d);
        if (count > 0) qsort(names, count, sizeof *names, CompareNames);
        for (i = 0; i < count; i++) {
            snprintf(path, sizeof path, "%s/%s", folder, names[i]);
            ConvertFile(x, path);
            free(names[i]);
        }
        free(names);
    }
    fprintf(x, "</CPT_Logs>\n");
    fclose(x);
}
