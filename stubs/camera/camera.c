/*
 * Stand-in for the camera: these machines have none, and OpenCV 4's own C capture calls always
 * answer NULL. This small library plays the three highgui calls the program makes, serving the
 * binary PPM (P6, 8-bit) files of the folder that CAMERA_FRAMES names as frames, in name order
 * and round again. The frame is an IplImage made by libopencv_core and owned by the capture, as
 * a real camera's is: it is overwritten by the next cvQueryFrame and freed by cvReleaseCapture.
 */
#include <dirent.h>
#include <stdio.h>
#include <stdlib.h>
#include <string.h>

/* OpenCV 4's C headers need a C++ compiler, so the few core_c.h calls used are declared here;
   the image itself stays opaque. */
#define IPL_DEPTH_8U 8
typedef struct _IplImage IplImage;
typedef struct CvSize { int width; int height; } CvSize;
IplImage *cvCreateImage(CvSize size, int depth, int channels);
void cvReleaseImage(IplImage **image);
void cvGetRawData(const void *arr, unsigned char **data, int *step, CvSize *roi_size);

typedef struct CvCapture {
    char **files;
    int count;
    int next;
    IplImage *frame;
    CvSize size;
} CvCapture;

static int is_frame(const char *name)
{
    size_t n = strlen(name);
    return n > 4 && strcmp(name + n - 4, ".ppm") == 0;
}

static int by_name(const void *a, const void *b)
{
    return strcmp(*(char *const *)a, *(char *const *)b);
}

CvCapture *cvCreateCameraCapture(int index)
{
    const char *folder = getenv("CAMERA_FRAMES");
    DIR *dir;
    struct dirent *entry;
    CvCapture *capture;
    (void)index;
    if (folder == NULL || (dir = opendir(folder)) == NULL)
        return NULL;
    capture = calloc(1, sizeof(CvCapture));
    while ((entry = readdir(dir)) != NULL) {
        if (!is_frame(entry->d_name))
            continue;
        capture->files = realloc(capture->files, (capture->count + 1) * sizeof(char *));
        capture->files[capture->count] = malloc(strlen(folder) + strlen(entry->d_name) + 2);
        sprintf(capture->files[capture->count++], "%s/%s", folder, entry->d_name);
    }
    closedir(dir);
    if (capture->count == 0) {
        free(capture);
        return NULL;
    }
    qsort(capture->files, capture->count, sizeof(char *), by_name);
    return capture;
}

IplImage *cvQueryFrame(CvCapture *capture)
{
    FILE *file;
    unsigned char *data;
    int width, height, maxval, step, x, y, ok;
    if (capture == NULL)
        return NULL;
    file = fopen(capture->files[capture->next], "rb");
    capture->next = (capture->next + 1) % capture->count;
    if (file == NULL)
        return NULL;
    ok = fscanf(file, "P6 %d %d %d", &width, &height, &maxval) == 3 && maxval == 255 && fgetc(file) != EOF;
    if (ok && (capture->frame == NULL || capture->size.width != width || capture->size.height != height)) {
        cvReleaseImage(&capture->frame);
        capture->size.width = width;
        capture->size.height = height;
        capture->frame = cvCreateImage(capture->size, IPL_DEPTH_8U, 3);
    }
    if (ok)
        cvGetRawData(capture->frame, &data, &step, NULL);
    for (y = 0; ok && y < height; y++) {
        unsigned char *row = data + y * step;
        ok = fread(row, 3, width, file) == (size_t)width;
        for (x = 0; x < width; x++) {
            unsigned char red = row[x * 3];
            row[x * 3] = row[x * 3 + 2];
            row[x * 3 + 2] = red;
        }
    }
    fclose(file);
    return ok ? capture->frame : NULL;
}

void cvReleaseCapture(CvCapture **capture)
{
    int i;
    if (capture == NULL || *capture == NULL)
        return;
    cvReleaseImage(&(*capture)->frame);
    for (i = 0; i < (*capture)->count; i++)
        free((*capture)->files[i]);
    free((*capture)->files);
    free(*capture);
    *capture = NULL;
}
