/*
 * unlha32.dll の代替（stub）。Windows の DLL はここでは手に入らないため、src/Archiver.vb が
 * 宣言する4つの関数だけを持ち、LHA 書庫の読み取りと解凍は Debian の liblhasa に任せる。
 * Mono からは libunlha32.dll.so として読み込まれる。
 */
#include <stdio.h>
#include <string.h>
#include <sys/stat.h>
#include <lhasa.h>

static int running = 0;     /* 解凍中なら 1 */

/* この代替のバージョン（1.00） */
unsigned short UnlhaGetVersion(void)
{
    return 100;
}

/* 解凍中なら TRUE */
int UnlhaGetRunning(void)
{
    return running;
}

/* 書庫のヘッダが読めれば TRUE、読めなければ FALSE（nMode は使わない） */
int UnlhaCheckArchive(const char *filename, int mode)
{
    LHAInputStream *stream = lha_input_stream_from((char *) filename);
    LHAReader *reader;
    int ok;

    if (stream == NULL)
        return 0;
    reader = lha_reader_new(stream);
    ok = reader != NULL && lha_reader_next_file(reader) != NULL;
    if (reader != NULL)
        lha_reader_free(reader);
    lha_input_stream_free(stream);
    return ok;
}

/* コマンドライン中の index 番目の "…" を buf に取り出す */
static int quoted(const char *cmdline, int index, char *buf, size_t size)
{
    const char *start, *end = NULL;

    for (; index >= 0; index--) {
        if ((start = strchr(end ? end + 1 : cmdline, '"')) == NULL || (end = strchr(start + 1, '"')) == NULL)
            return 0;
    }
    snprintf(buf, size, "%.*s", (int) (end - start - 1), start + 1);
    return 1;
}

/* path の途中のフォルダを順に作る */
static void make_parents(char *path)
{
    char *sep;

    for (sep = strchr(path + 1, '/'); sep != NULL; sep = strchr(sep + 1, '/')) {
        *sep = '\0';
        mkdir(path, 0777);
        *sep = '/';
    }
}

/* x:"書庫" "解凍先" -y の形のコマンドで書庫の全ファイルを解凍先に展開する。成功なら 0 */
int Unlha(int hwnd, const char *cmdline, char *output, int size)
{
    char source[4096], target[4096], path[8448];
    LHAInputStream *stream;
    LHAReader *reader;
    LHAFileHeader *header;
    int result = 0;

    if (cmdline[0] != 'x' || !quoted(cmdline, 0, source, sizeof source) || !quoted(cmdline, 1, target, sizeof target)
        || (stream = lha_input_stream_from(source)) == NULL)
        return -1;
    if ((reader = lha_reader_new(stream)) == NULL) {
        lha_input_stream_free(stream);
        return -1;
    }
    running = 1;
    while (result == 0 && (header = lha_reader_next_file(reader)) != NULL) {
        snprintf(path, sizeof path, "%s/%s%s", target, header->path ? header->path : "",
                 header->filename ? header->filename : "");
        make_parents(path);
        if (!lha_reader_extract(reader, path, NULL, NULL))
            result = -1;
    }
    running = 0;
    lha_reader_free(reader);
    lha_input_stream_free(stream);
    return result;
}
