/* Stand-in for the pulser board's USB library ISIUCom, which cannot be had here: the functions
   002's clsUSBUCom declares and calls, with the same signatures (64-bit Mono), plus
   StandInSetDevice, through which the simulated tester (stubs/Quasi97/SimTester.vb, managed)
   answers every register read and write. Device n is "\\.\Ezusb-n"; it is there while the tester
   answers a read of its firmware register. Built by `dotnet build` (stubs/Quasi97/Quasi97.vbproj)
   into bin/libISIUCom.so. */
#include <stdint.h>
#include <stdlib.h>
#include <string.h>

#define INVALID_HANDLE 0xFFFFFFFFu
#define FIRMWARE 0xF001
#define RELEASE_CS 1 /* flag: chip select is released after this word (single accesses, end of a burst) */
#define BURST 2      /* flag: the word is one clock of a burst (FIFO) transfer */

/* A word read: the data, or -1 when no device n answers. A write: -1 likewise, else 0. */
typedef int (*read_word)(int dev, int addr, int flags);
typedef int (*write_word)(int dev, int addr, int data, int flags);
static read_word device_read;
static write_word device_write;
static int release_cs = 1; /* set by SetA3Instr before each burst */

void StandInSetDevice(read_word read, write_word write) { device_read = read; device_write = write; }

static int answers(uint32_t h) { return device_read && h < 32 && device_read((int)h, FIRMWARE, RELEASE_CS) >= 0; }

uint32_t OpenUSBHandle(const char *name)
{
    const char *dash = strrchr(name, '-');
    uint32_t h = dash ? (uint32_t)strtoul(dash + 1, NULL, 10) : INVALID_HANDLE;
    return answers(h) ? h : INVALID_HANDLE;
}

void CloseUSBHandle(uint32_t h) { (void)h; }

uint32_t GetPtr(uint32_t h) { return answers(h) ? h : INVALID_HANDLE; }

int GetDevDescr(uint32_t h, uint32_t *vendor, uint32_t *product)
{
    if (!answers(h)) return 0;
    *vendor = 0x0547;
    *product = 0x1011;
    return 1;
}

int64_t GetPipeInfo(uint32_t h) { (void)h; return 0; }

void SetA3Instr(uint32_t h, int reset_cs) { (void)h; release_cs = reset_cs; }

int SingleWrite(uint32_t h, uint16_t addr, uint16_t data)
{
    return device_write && h < 32 && device_write((int)h, addr, data, RELEASE_CS) >= 0;
}

int SingleRead(uint32_t h, uint16_t addr, uint16_t *data)
{
    int v = device_read && h < 32 ? device_read((int)h, addr, RELEASE_CS) : -1;
    if (v < 0) return 0;
    *data = (uint16_t)v;
    return 1;
}

int BurstFifoWrite(uint32_t h, uint16_t addr, uint32_t *len, const uint16_t *buf)
{
    uint32_t i;
    if (!answers(h)) return 0;
    for (i = 0; i < *len; i++)
        device_write((int)h, addr, buf[i], BURST | (release_cs && i + 1 == *len ? RELEASE_CS : 0));
    return 1;
}

int BurstFifoRead(uint32_t h, uint16_t addr, uint32_t *len, uint16_t *buf)
{
    uint32_t i;
    if (!answers(h)) return 0;
    for (i = 0; i < *len; i++)
        buf[i] = (uint16_t)device_read((int)h, addr, BURST | (release_cs && i + 1 == *len ? RELEASE_CS : 0));
    return 1;
}
