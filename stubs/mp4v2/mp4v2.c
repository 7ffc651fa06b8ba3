/* Stand-in for the MP4 tag libraries libMP4V2.dll and MP4V2VBWrapper.dll, which no registry
 * serves here. It has only the calls that the program makes, and reads a file's real iTunes tags,
 * cover and chapters through libavformat. Built twice, as libMP4V2.so and libMP4V2VBWrapper.so.
 * Strings handed back are malloc'd copies: Mono's marshaller takes them over and frees them; the
 * chapter text is kept here until VBMP4FreeChapterData. */
#include <stdint.h>
#include <stdlib.h>
#include <string.h>
#include <stdio.h>
#include <libavformat/avformat.h>

typedef struct { int16_t index, total; } trackDisk;

/* The layout of MP4V2Wrapper.VBMP4Tags, field by field. */
typedef struct {
    char *name, *artist, *albumArtist, *album, *grouping, *comment, *genre, *releaseDate, *kind;
    trackDisk track, disk;
    uint8_t compilation, advisory;
    char *tvShow, *tvNetwork, *tvEpisodeID;
    int32_t tvSeason, tvEpisode;
    char *description, *longDescription, *contentRating, *MOVI, *sortName, *sortArtist,
         *sortAlbumArtist, *sortAlbum, *sortTVShow, *copyright, *encodingTool, *encodedBy;
    uint8_t podcast;
    char *keywords, *category;
    uint8_t gapless, HD;
    int32_t ContentID;
    char *keywordTitle;
} VBMP4Tags;

typedef struct { int32_t numSamples, timeScale; int64_t duration; } VBChapterInfo;

/* The cover of the file last fetched, kept between calls as the wrapper DLL does. */
static uint8_t *cover;
static int coverSize;

/* The program hands over Windows paths such as /ARCHIVE\FILM.M4V; the path separator here is /. */
void *MP4Read(const char *filename)
{
    AVFormatContext *fc = NULL;
    AVDictionary *opts = NULL;
    char *path = strdup(filename);
    for (char *c = path; *c; c++) if (*c == '\\') *c = '/';
    av_log_set_level(AV_LOG_QUIET);
    av_dict_set(&opts, "export_all", "1", 0);
    int rc = avformat_open_input(&fc, path, av_find_input_format("mov"), &opts);
    free(path);
    av_dict_free(&opts);
    return rc < 0 ? NULL : fc;
}

void MP4Close(void *file)
{
    AVFormatContext *fc = file;
    if (fc) avformat_close_input(&fc);
}

void *VBMP4TagsAlloc(void)
{
    static VBMP4Tags tags;
    return &tags;
}

static char *tag(AVFormatContext *fc, const char *key)
{
    AVDictionaryEntry *e = av_dict_get(fc->metadata, key, NULL, 0);
    return e ? strdup(e->value) : NULL;
}

static int number(AVFormatContext *fc, const char *key)
{
    AVDictionaryEntry *e = av_dict_get(fc->metadata, key, NULL, 0);
    return e ? atoi(e->value) : 0;
}

void VBMP4TagsFetch(VBMP4Tags *vb, void *file)
{
    AVFormatContext *fc = file;
    free(cover);
    cover = NULL;
    coverSize = 0;
    if (!fc) return;

    vb->name = tag(fc, "title");
    vb->artist = tag(fc, "artist");
    vb->releaseDate = tag(fc, "date");
    vb->genre = tag(fc, "genre");
    vb->description = tag(fc, "description");
    vb->longDescription = tag(fc, "synopsis");
    switch (number(fc, "media_type")) {
    case 9: vb->kind = strdup("Movie"); break;
    case 10: vb->kind = strdup("TV Show"); break;
    case 6: vb->kind = strdup("Music Video"); break;
    }
    vb->tvShow = tag(fc, "show");
    vb->tvNetwork = tag(fc, "network");
    vb->tvEpisodeID = tag(fc, "episode_id");
    vb->tvSeason = number(fc, "season_number");
    vb->tvEpisode = number(fc, "episode_sort");
    vb->HD = (uint8_t)number(fc, "hd_video");
    vb->ContentID = number(fc, "cnID");
    vb->contentRating = tag(fc, "iTunEXTC");
    vb->MOVI = tag(fc, "iTunMOVI");

    for (unsigned i = 0; i < fc->nb_streams; i++) {
        AVStream *st = fc->streams[i];
        if ((st->disposition & AV_DISPOSITION_ATTACHED_PIC) && st->attached_pic.size > 0) {
            coverSize = st->attached_pic.size;
            cover = malloc(coverSize);
            memcpy(cover, st->attached_pic.data, coverSize);
            break;
        }
    }
}

/* The strings belong to the caller's marshaller; only the kept state is let go. */
void VBMP4TagsFree(VBMP4Tags *vb)
{
    (void)vb;
    free(cover);
    cover = NULL;
    coverSize = 0;
}

/* With no buffer, the cover's byte count; with one, the bytes copied into it. */
int VBMP4GetCoverArt(uint8_t *buff)
{
    if (buff && cover) memcpy(buff, cover, coverSize);
    return coverSize;
}

/* Chapter times are given in milliseconds. */
void VBMP4GetChapterInfo(void *file, VBChapterInfo *ci)
{
    AVFormatContext *fc = file;
    ci->numSamples = fc ? (int32_t)fc->nb_chapters : 0;
    ci->timeScale = 1000;
    ci->duration = fc && fc->duration > 0 ? fc->duration / 1000 : 0;
}

static char *chapterText;

/* One line a chapter: its duration in milliseconds, a tab, its title. */
char *VBMP4GetChapterData(void *file)
{
    AVFormatContext *fc = file;
    size_t size = 1, len = 0;
    char *out = calloc(1, 1);
    free(chapterText);
    for (unsigned i = 0; fc && i < fc->nb_chapters; i++) {
        AVChapter *ch = fc->chapters[i];
        AVDictionaryEntry *t = av_dict_get(ch->metadata, "title", NULL, 0);
        const char *title = t ? t->value : "";
        long long ms = av_rescale_q(ch->end - ch->start, ch->time_base, (AVRational){1, 1000});
        size += strlen(title) + 24;
        out = realloc(out, size);
        len += sprintf(out + len, "%lld\t%s\n", ms, title);
    }
    return chapterText = out;
}

void VBMP4FreeChapterData(void)
{
    free(chapterText);
    chapterText = NULL;
}
