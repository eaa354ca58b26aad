/*
 * Stand-in for the FT232R driver (FTD2XX.DLL) and for the AVR chip on its bit-bang pins.
 * This is not the vendor's driver: it is a device stand-in that holds only the driver functions
 * that src/Form1.vb calls, with the argument types of its Declare lines, and a simulated chip that
 * answers the program's own LVSP and HVSP sequences. Built by the project's commands into
 * libFTD2XX.DLL.so, the name Mono loads for Lib "FTD2XX.DLL".
 *
 * FTD2XX_DEVICES lists the attached FT232Rs as SERIAL:SIGNATURE words (default A9000001:1E950F).
 * FTD2XX_IMAGE_DIR, when set, keeps each chip in <dir>/<serial>.bin: 32768 bytes of flash, 1024 of
 * EEPROM, then the low, high and extended fuse.
 */
#include <stdint.h>
#include <stdio.h>
#include <stdlib.h>
#include <string.h>
#include <time.h>

#define FT_OK 0
#define FT_INVALID_HANDLE 1
#define FT_DEVICE_NOT_FOUND 2
#define FT_DEVICE_NOT_OPENED 3
#define FT_INVALID_PARAMETER 6
#define FT_OPEN_BY_SERIAL_NUMBER 1
#define FT_LIST_NUMBER_ONLY 0x80000000u
#define FT_LIST_BY_INDEX 0x40000000u
#define FT_PURGE_RX 1

#define MAX_DEVICES 16
#define FLASH_BYTES 32768
#define EEPROM_BYTES 1024
#define QUEUE_BYTES 65536
#define WRITE_MS 5 /* an LVSP write keeps the chip busy about this long, as the datasheet's 4.5 ms */

/* Pins on the FT232R data bus. */
#define PIN_POWER 0x01
#define PIN_NO_12V 0x02
#define PIN_SCI 0x04
#define PIN_MISO 0x08
#define PIN_SII 0x08
#define PIN_SDO 0x20
#define PIN_SCK 0x20
#define PIN_MOSI 0x40
#define PIN_SDI 0x40
#define PIN_RESET 0x80

enum { CHIP_OFF, CHIP_LVSP, CHIP_HVSP };

typedef struct {
    char serial[9];
    uint32_t signature;
    uint8_t flash[FLASH_BYTES];
    uint8_t eeprom[EEPROM_BYTES];
    uint8_t fuse[3]; /* low, high, extended */
    int open;
    uint8_t mask, mode, out, pins, driven; /* driven: the chip's level on MISO or SDO */
    uint8_t queue[QUEUE_BYTES];
    int queued;
    /* the chip */
    int state, enabled, bits, frame_edge;
    uint8_t instr[4], shift, out_byte, sdi, sii;
    uint8_t command, addr_low, addr_high, data_low, data_high;
    uint16_t page[64];
    uint8_t eeprom_page[4];
    double busy_until; /* LVSP: until then F0 answers 01 and instructions are ignored */
} Device;

static Device devices[MAX_DEVICES];
static int device_count = -1;

static int page_words(Device *d)
{
    uint32_t s = d->signature;
    return (s == 0x1E9406 || s == 0x1E940B || s == 0x1E950F) ? 64 : 32;
}

/* The chip's image file in FTD2XX_IMAGE_DIR, or NULL when that is not set. */
static FILE *open_image(Device *d, const char *mode)
{
    char path[4096];
    if (!getenv("FTD2XX_IMAGE_DIR"))
        return NULL;
    snprintf(path, sizeof path, "%s/%s.bin", getenv("FTD2XX_IMAGE_DIR"), d->serial);
    return fopen(path, mode);
}

static void load_image(Device *d)
{
    FILE *f = open_image(d, "rb");
    if (!f)
        return;
    fread(d->flash, 1, FLASH_BYTES, f);
    fread(d->eeprom, 1, EEPROM_BYTES, f);
    fread(d->fuse, 1, 3, f);
    fclose(f);
}

static void save_image(Device *d)
{
    FILE *f = open_image(d, "wb");
    if (!f)
        return;
    fwrite(d->flash, 1, FLASH_BYTES, f);
    fwrite(d->eeprom, 1, EEPROM_BYTES, f);
    fwrite(d->fuse, 1, 3, f);
    fclose(f);
}

static void init_devices(void)
{
    const char *list = getenv("FTD2XX_DEVICES");
    char word[64];
    int used;
    if (device_count >= 0)
        return;
    if (!list)
        list = "A9000001:1E950F";
    device_count = 0;
    while (device_count < MAX_DEVICES && sscanf(list, " %63s%n", word, &used) == 1) {
        Device *d = &devices[device_count];
        char *colon = strchr(word, ':');
        list += used;
        if (!colon)
            continue;
        *colon = 0;
        snprintf(d->serial, sizeof d->serial, "%.8s", word);
        d->signature = (uint32_t)strtoul(colon + 1, NULL, 16);
        memset(d->flash, 0xFF, FLASH_BYTES);
        memset(d->eeprom, 0xFF, EEPROM_BYTES);
        d->fuse[0] = 0x62;
        d->fuse[1] = 0xD9;
        d->fuse[2] = 0xFF;
        device_count++;
    }
}

static Device *device_of(int32_t handle)
{
    if (handle < 1 || handle > device_count || !devices[handle - 1].open)
        return NULL;
    return &devices[handle - 1];
}

/* ---- the chip ---- */

static void clear_buffers(Device *d)
{
    memset(d->page, 0xFF, sizeof d->page);
    memset(d->eeprom_page, 0xFF, sizeof d->eeprom_page);
}

static void erase(Device *d)
{
    memset(d->flash, 0xFF, FLASH_BYTES);
    memset(d->eeprom, 0xFF, EEPROM_BYTES);
}

static uint8_t flash_byte(Device *d, unsigned word, int high)
{
    return d->flash[(word % (FLASH_BYTES / 2)) * 2 + high];
}

static void write_flash_page(Device *d, unsigned word)
{
    int n = page_words(d), i;
    unsigned first = (word % (FLASH_BYTES / 2)) / n * n;
    for (i = 0; i < n; i++) {
        d->flash[(first + i) * 2] = d->page[i] & 0xFF;
        d->flash[(first + i) * 2 + 1] = d->page[i] >> 8;
    }
    clear_buffers(d);
}

static void write_eeprom_page(Device *d, unsigned addr)
{
    memcpy(&d->eeprom[(addr % EEPROM_BYTES) & ~3u], d->eeprom_page, 4);
    clear_buffers(d);
}

static uint8_t signature_byte(Device *d, unsigned i)
{
    return i < 3 ? (d->signature >> (16 - 8 * i)) & 0xFF : 0;
}

static double now_ms(void)
{
    struct timespec t;
    clock_gettime(CLOCK_MONOTONIC, &t);
    return t.tv_sec * 1000.0 + t.tv_nsec / 1e6;
}

/* The answer of a read instruction, known once its first three bytes are in; -1 for others. */
static int lvsp_read(Device *d)
{
    uint8_t *b = d->instr;
    unsigned addr = (b[1] << 8) | b[2];
    switch (b[0]) {
    case 0xF0: return now_ms() < d->busy_until ? 0x01 : 0x00;
    case 0x30: return signature_byte(d, b[2]);
    case 0x50: return b[1] == 0x08 ? d->fuse[2] : d->fuse[0];
    case 0x58: return d->fuse[1];
    case 0x20: return flash_byte(d, addr, 0);
    case 0x28: return flash_byte(d, addr, 1);
    case 0xA0: return d->eeprom[addr % EEPROM_BYTES];
    }
    return -1;
}

static void lvsp_execute(Device *d)
{
    uint8_t *b = d->instr;
    unsigned addr = (b[1] << 8) | b[2];
    if (b[0] == 0xAC && b[1] == 0x53) {
        d->enabled = 1;
        return;
    }
    if (!d->enabled || now_ms() < d->busy_until)
        return;
    if (b[0] == 0xAC || b[0] == 0x4C || b[0] == 0xC2)
        d->busy_until = now_ms() + WRITE_MS;
    switch (b[0]) {
    case 0xAC:
        if (b[1] == 0x80) erase(d);
        else if (b[1] == 0xA0) d->fuse[0] = b[3];
        else if (b[1] == 0xA8) d->fuse[1] = b[3];
        else if (b[1] == 0xA4) d->fuse[2] = b[3];
        break;
    case 0x40: d->page[b[2] % page_words(d)] = (d->page[b[2] % page_words(d)] & 0xFF00) | b[3]; break;
    case 0x48: d->page[b[2] % page_words(d)] = (d->page[b[2] % page_words(d)] & 0x00FF) | (b[3] << 8); break;
    case 0x4C: write_flash_page(d, addr); break;
    case 0xC1: d->eeprom_page[b[2] % 4] = b[3]; break;
    case 0xC2: write_eeprom_page(d, addr); break;
    }
}

/* A rising SCK edge: MISO shows the next bit of the output byte, then MOSI is taken. */
static void lvsp_edge(Device *d, uint8_t pins)
{
    int m = d->bits % 8, p = (d->bits / 8) % 4;
    if (m == 0) {
        int read = p == 3 ? lvsp_read(d) : -1;
        d->out_byte = read >= 0 && d->enabled ? read : d->shift;
    }
    d->driven = (d->out_byte >> (7 - m)) & 1 ? PIN_MISO : 0;
    d->shift = (d->shift << 1) | ((pins & PIN_MOSI) ? 1 : 0);
    if (m == 7) {
        d->instr[p] = d->shift;
        if (p == 3)
            lvsp_execute(d);
    }
    d->bits++;
}

/* A completed HVSP frame; returns the chip's output byte for the next frame. */
static uint8_t hvsp_frame(Device *d, uint8_t sdi, uint8_t sii)
{
    unsigned addr = (d->addr_high << 8) | d->addr_low;
    switch (sii) {
    case 0x4C: d->command = sdi; break;
    case 0x0C: d->addr_low = sdi; break;
    case 0x1C: d->addr_high = sdi; break;
    case 0x2C: d->data_low = sdi; break;
    case 0x3C: d->data_high = sdi; break;
    case 0x7D: d->page[addr % page_words(d)] = (d->data_high << 8) | d->data_low; break;
    case 0x6D: d->eeprom_page[addr % 4] = d->data_low; break;
    case 0x64:
        if (d->command == 0x80) erase(d);
        else if (d->command == 0x10) write_flash_page(d, addr);
        else if (d->command == 0x11) write_eeprom_page(d, addr);
        else if (d->command == 0x40) d->fuse[0] = d->data_low;
        break;
    case 0x74: if (d->command == 0x40) d->fuse[1] = d->data_low; break;
    case 0x66: if (d->command == 0x40) d->fuse[2] = d->data_low; break;
    case 0x68:
        if (d->command == 0x02) return flash_byte(d, addr, 0);
        if (d->command == 0x08) return signature_byte(d, d->addr_low);
        if (d->command == 0x03) return d->eeprom[addr % EEPROM_BYTES];
        if (d->command == 0x04) return d->fuse[0];
        break;
    case 0x78: if (d->command == 0x02) return flash_byte(d, addr, 1); break;
    case 0x7A: if (d->command == 0x04) return d->fuse[1]; break;
    case 0x6A: if (d->command == 0x04) return d->fuse[2]; break;
    }
    return 0x00;
}

/* A rising SCI edge: edge 0 is the start bit, 1-8 carry SDI and SII, 9-10 end the frame. */
static void hvsp_edge(Device *d, uint8_t pins)
{
    int e = d->frame_edge;
    if (e <= 7)
        d->driven = (d->out_byte >> (7 - e)) & 1 ? PIN_SDO : 0;
    if (e >= 1 && e <= 8) {
        d->sdi = (d->sdi << 1) | ((pins & PIN_SDI) ? 1 : 0);
        d->sii = (d->sii << 1) | ((pins & PIN_SII) ? 1 : 0);
    }
    if (e == 10) {
        d->out_byte = hvsp_frame(d, d->sdi, d->sii);
        d->driven = PIN_SDO;
        d->frame_edge = 0;
    } else {
        d->frame_edge = e + 1;
    }
}

static uint8_t pin_levels(Device *d)
{
    uint8_t inputs = 0xFF;
    if (d->mode == 0)
        return 0xFF;
    if (d->state == CHIP_LVSP)
        inputs = (inputs & ~PIN_MISO) | d->driven;
    else if (d->state == CHIP_HVSP)
        inputs = (inputs & ~PIN_SDO) | d->driven;
    return (d->out & d->mask) | (inputs & ~d->mask);
}

/* Sets the chip's state from power, 12 V and RESET; entering a programming mode starts afresh. */
static void update_state(Device *d, uint8_t pins)
{
    int state = CHIP_OFF;
    if (d->mode != 0 && (pins & PIN_POWER))
        state = !(pins & PIN_NO_12V) ? CHIP_HVSP : !(pins & PIN_RESET) ? CHIP_LVSP : CHIP_OFF;
    if (state != d->state) {
        d->state = state;
        d->enabled = d->bits = d->frame_edge = 0;
        d->shift = d->out_byte = 0;
        d->driven = state == CHIP_HVSP ? PIN_SDO : 0;
        clear_buffers(d);
    }
}

static void apply(Device *d, uint8_t byte)
{
    uint8_t before = d->pins, after;
    if (d->queued < QUEUE_BYTES)
        d->queue[d->queued++] = before;
    d->out = byte;
    after = pin_levels(d);
    update_state(d, after);
    if (d->state == CHIP_LVSP && !(before & PIN_SCK) && (after & PIN_SCK))
        lvsp_edge(d, after);
    else if (d->state == CHIP_HVSP && !(before & PIN_SCI) && (after & PIN_SCI))
        hvsp_edge(d, after);
    d->pins = pin_levels(d);
}

/* ---- the driver functions ---- */

int32_t FT_ListDevices(void *arg1, char *arg2, uint32_t flags)
{
    init_devices();
    if (flags & FT_LIST_NUMBER_ONLY) {
        *(int32_t *)arg1 = device_count;
        return FT_OK;
    }
    if ((flags & FT_LIST_BY_INDEX) && (flags & FT_OPEN_BY_SERIAL_NUMBER)) {
        int32_t index = (int32_t)(intptr_t)arg1;
        if (index < 0 || index >= device_count)
            return FT_DEVICE_NOT_FOUND;
        memcpy(arg2, devices[index].serial, 9);
        return FT_OK;
    }
    return FT_INVALID_PARAMETER;
}

static int32_t open_device(int index, int32_t *handle)
{
    Device *d = &devices[index];
    if (d->open)
        return FT_DEVICE_NOT_OPENED;
    load_image(d);
    d->open = 1;
    d->mode = 0;
    d->out = 0;
    d->queued = 0;
    update_state(d, 0xFF);
    d->pins = pin_levels(d);
    *handle = index + 1;
    return FT_OK;
}

int32_t FT_Open(int32_t index, int32_t *handle)
{
    init_devices();
    if (index < 0 || index >= device_count)
        return FT_DEVICE_NOT_FOUND;
    return open_device(index, handle);
}

int32_t FT_OpenEx(const char *serial, int32_t flags, int32_t *handle)
{
    int i;
    init_devices();
    if (flags != FT_OPEN_BY_SERIAL_NUMBER || !serial)
        return FT_INVALID_PARAMETER;
    for (i = 0; i < device_count; i++)
        if (strcmp(devices[i].serial, serial) == 0)
            return open_device(i, handle);
    return FT_DEVICE_NOT_FOUND;
}

int32_t FT_Close(int32_t handle)
{
    Device *d = device_of(handle);
    if (!d)
        return FT_INVALID_HANDLE;
    d->mode = 0;
    update_state(d, 0xFF);
    save_image(d);
    d->open = 0;
    return FT_OK;
}

int32_t FT_ResetDevice(int32_t handle)
{
    Device *d = device_of(handle);
    if (!d)
        return FT_INVALID_HANDLE;
    d->queued = 0;
    return FT_OK;
}

int32_t FT_SetBaudRate(int32_t handle, int32_t baud)
{
    return device_of(handle) && baud > 0 ? FT_OK : FT_INVALID_HANDLE;
}

int32_t FT_SetBitMode(int32_t handle, uint8_t mask, uint8_t mode)
{
    Device *d = device_of(handle);
    if (!d)
        return FT_INVALID_HANDLE;
    d->mask = mask;
    d->mode = mode;
    d->pins = pin_levels(d);
    update_state(d, d->pins);
    d->pins = pin_levels(d);
    return FT_OK;
}

int32_t FT_Purge(int32_t handle, int32_t mask)
{
    Device *d = device_of(handle);
    if (!d)
        return FT_INVALID_HANDLE;
    if (mask & FT_PURGE_RX)
        d->queued = 0;
    return FT_OK;
}

int32_t FT_Write(int32_t handle, const uint8_t *buffer, int32_t size, int32_t *written)
{
    Device *d = device_of(handle);
    int32_t i;
    if (!d)
        return FT_INVALID_HANDLE;
    for (i = 0; i < size && d->mode != 0; i++)
        apply(d, buffer[i]);
    *written = size;
    return FT_OK;
}

int32_t FT_Read(int32_t handle, uint8_t *buffer, int32_t size, int32_t *read)
{
    Device *d = device_of(handle);
    int32_t n;
    if (!d)
        return FT_INVALID_HANDLE;
    n = size < d->queued ? size : d->queued;
    memcpy(buffer, d->queue, n);
    memmove(d->queue, d->queue + n, d->queued - n);
    d->queued -= n;
    *read = n;
    return FT_OK;
}
