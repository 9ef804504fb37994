/* Stand-in for MELRATRO_LABS_GPIB.dll, the driver of the USB-GPIB controller that the three
 * programs drive. The adapter, its bus and its instruments are a device that can't be had here;
 * this plain stand-in keeps one simulated bus for all programs on the machine in a file mapped
 * into memory (GPIB_STUB_BUS, by default /tmp/melratro_gpib_bus; a new file is the power-on
 * state), with a simulated SCPI multimeter at each primary address 1 to 30. The build compiles it
 * with gcc into libMELRATRO_LABS_GPIB.so beside each program and test project. */
#include <errno.h>
#include <fcntl.h>
#include <stdarg.h>
#include <stdio.h>
#include <stdlib.h>
#include <string.h>
#include <strings.h>
#include <sys/mman.h>
#include <sys/stat.h>
#include <time.h>
#define read unistd_read
#define write unistd_write
#include <unistd.h>
#undef read
#undef write

#define MAGIC 0x47504942
#define ERRORS 10

/* One multimeter: its IEEE 488.2 status registers, queues and measurement. */
struct dmm {
    unsigned char ese, esr, sre, summary, rqs, remote, bus_trigger;
    int measuring;   /* 0 idle, 1 waiting for its trigger, 2 measuring until done_at */
    int answer;      /* what the measurement's end queues: 0 nothing, 1 the reading, 2 "1" (*OPC?) */
    int opc;         /* *OPC waits for the measurement's end */
    int has_reading, errors;
    short error[ERRORS];
    double done_at, volts, range, nplc, reading;
    char out[128];
};

struct bus {
    unsigned magic;
    int read_timeout, write_timeout;
    unsigned char terminator, address, led;
    struct dmm dmm[31];
};

static struct bus *bus;
static int failed;
static char description[256] = "no error";

static void succeed(void)
{
    failed = 0;
    strcpy(description, "no error");
}

static int fail(const char *format, ...)
{
    va_list args;
    va_start(args, format);
    vsnprintf(description, sizeof description, format, args);
    va_end(args);
    failed = 1;
    return 0;
}

static double now_ms(void)
{
    struct timespec t;
    clock_gettime(CLOCK_REALTIME, &t);
    return t.tv_sec * 1e3 + t.tv_nsec / 1e6;
}

/* The settings that power-on and *RST give. */
static void reset(struct dmm *d)
{
    d->measuring = d->answer = d->opc = d->has_reading = d->bus_trigger = 0;
    d->range = 1000;
    d->nplc = 10;
}

/* Maps the bus file unless it is mapped; every call starts here and so clears the error. */
static int open_bus(void)
{
    const char *path = getenv("GPIB_STUB_BUS");
    struct stat st;
    int fd;

    succeed();
    if (bus)
        return 1;
    if (!path || !*path)
        path = "/tmp/melratro_gpib_bus";
    fd = open(path, O_RDWR | O_CREAT, 0666);
    if (fd < 0 || fstat(fd, &st) != 0
        || (st.st_size != sizeof *bus && (ftruncate(fd, 0) != 0 || ftruncate(fd, sizeof *bus) != 0))) {
        fail("cannot open the bus %s: %s", path, strerror(errno));
        if (fd >= 0)
            close(fd);
        return 0;
    }
    bus = mmap(NULL, sizeof *bus, PROT_READ | PROT_WRITE, MAP_SHARED, fd, 0);
    close(fd);
    if (bus == MAP_FAILED) {
        bus = NULL;
        return fail("cannot map the bus %s: %s", path, strerror(errno));
    }
    if (bus->magic != MAGIC) {
        memset(bus, 0, sizeof *bus);
        bus->read_timeout = bus->write_timeout = 1000;
        bus->terminator = 1;
        for (int i = 0; i < 31; i++)
            reset(&bus->dmm[i]);
        bus->magic = MAGIC;
    }
    return 1;
}

static unsigned char status(struct dmm *d)
{
    return (d->out[0] ? 0x10 : 0) | (d->errors ? 0x04 : 0) | ((d->esr & d->ese) ? 0x20 : 0);
}

static void queue_error(struct dmm *d, int code)
{
    if (d->errors < ERRORS)
        d->error[d->errors++] = code;
    d->esr |= code <= -200 ? 0x10 : 0x20; /* execution error, else command error */
}

static void fetch(struct dmm *d)
{
    if (d->has_reading)
        snprintf(d->out, sizeof d->out, "%+.8E", d->reading);
    else if (d->measuring)
        d->answer = 1;
    else
        queue_error(d, -230);
}

/* Ends a measurement whose time is up, then requests service when a bit that *SRE enables has
 * become set, until the request is polled or its cause is cleared. */
static void refresh(struct dmm *d)
{
    unsigned char summary;

    if (d->measuring == 2 && now_ms() >= d->done_at) {
        d->measuring = 0;
        d->has_reading = 1;
        d->reading = (d->volts < 0 ? -d->volts : d->volts) > d->range ? 9.9e37 : d->volts;
        if (d->opc)
            d->esr |= 1;
        if (d->answer == 1)
            fetch(d);
        else if (d->answer == 2)
            strcpy(d->out, "1");
        d->opc = d->answer = 0;
    }
    summary = status(d) & d->sre;
    if (summary & ~d->summary)
        d->rqs = 1;
    if (!summary)
        d->rqs = 0;
    d->summary = summary;
}

/* The instrument at a primary address, or NULL with the error set. */
static struct dmm *listener(unsigned char address)
{
    if (!open_bus())
        return NULL;
    if (address < 1 || address > 30) {
        fail("no listener at address %d", address);
        return NULL;
    }
    refresh(&bus->dmm[address]);
    return &bus->dmm[address];
}

static void start(struct dmm *d)
{
    const char *volts = getenv("GPIB_STUB_VOLTS");

    d->volts = volts ? atof(volts) : 0;
    d->measuring = 2;
    d->done_at = now_ms() + d->nplc * 20;
}

static void trigger(struct dmm *d)
{
    if (d->measuring == 1)
        start(d);
}

static void initiate(struct dmm *d)
{
    d->has_reading = 0;
    d->measuring = 1;
    if (!d->bus_trigger)
        start(d);
}

/* Whether text names pattern, case-insensitive, each node in its short form (the pattern's
 * capitals) or its long form: "SYST:ERR?" and "system:error?" both name "SYSTem:ERRor?". */
static int is(const char *text, const char *pattern)
{
    if (*text == ':')
        text++;
    for (;;) {
        size_t t = strcspn(text, ":?"), p = strcspn(pattern, ":?"), s = 0;

        while (s < p && (pattern[s] < 'a' || pattern[s] > 'z'))
            s++;
        if ((t != p && t != s) || strncasecmp(text, pattern, t) != 0 || text[t] != pattern[p])
            return 0;
        if (!text[t])
            return 1;
        text += t + 1;
        pattern += p + 1;
    }
}

static void command(struct dmm *d, const char *text)
{
    char header[64] = "", argument[64] = "";

    sscanf(text, " %63s %63s", header, argument);
    if (!header[0])
        return;
    if (is(header, "*IDN?"))
        snprintf(d->out, sizeof d->out, "MELRATRO LABS,GPIB STAND-IN DMM,%d,1.0", (int)(d - bus->dmm));
    else if (is(header, "*RST"))
        reset(d);
    else if (is(header, "*CLS"))
        d->esr = d->errors = d->opc = 0;
    else if (is(header, "*ESE"))
        d->ese = atoi(argument);
    else if (is(header, "*SRE"))
        d->sre = atoi(argument) & ~0x40;
    else if (is(header, "*ESR?")) {
        snprintf(d->out, sizeof d->out, "%d", d->esr);
        d->esr = 0;
    } else if (is(header, "*STB?"))
        snprintf(d->out, sizeof d->out, "%d", status(d) | (d->summary ? 0x40 : 0));
    else if (is(header, "*OPC")) {
        if (d->measuring)
            d->opc = 1;
        else
            d->esr |= 1;
    } else if (is(header, "*OPC?")) {
        if (d->measuring)
            d->answer = 2;
        else
            strcpy(d->out, "1");
    } else if (is(header, "*TRG"))
        trigger(d);
    else if (is(header, "SYSTem:ERRor?")) {
        if (!d->errors)
            strcpy(d->out, "+0,\"No error\"");
        else {
            int code = d->error[0];
            snprintf(d->out, sizeof d->out, "%+d,\"%s\"", code, code == -113 ? "Undefined header"
                     : code == -224 ? "Illegal parameter value" : "Data stale");
            memmove(d->error, d->error + 1, --d->errors * sizeof d->error[0]);
        }
    } else if (is(header, "CONFigure:VOLTage:DC")) {
        d->measuring = d->answer = d->opc = d->has_reading = d->bus_trigger = 0;
        d->range = atof(argument) > 0 ? atof(argument) : 1000;
    } else if (is(header, "VOLTage:DC:NPLCycles"))
        d->nplc = atof(argument);
    else if (is(header, "TRIGger:SOURce")) {
        if (is(argument, "IMMediate") || is(argument, "BUS"))
            d->bus_trigger = is(argument, "BUS");
        else
            queue_error(d, -224);
    } else if (is(header, "INITiate"))
        initiate(d);
    else if (is(header, "FETCh?"))
        fetch(d);
    else if (is(header, "READ?")) {
        initiate(d);
        fetch(d);
    } else
        queue_error(d, -113);
}

int connected(void)
{
    return open_bus();
}

void close_connection(void)
{
    if (bus)
        munmap(bus, sizeof *bus);
    bus = NULL;
    succeed();
}

int gpib_error(void)
{
    return failed;
}

char *error_description(void)
{
    return strdup(description);
}

char *version(void)
{
    succeed();
    return strdup("MELRATRO_LABS_GPIB stand-in 1.0");
}

void set_timeouts(int read_timeout, int write_timeout)
{
    if (open_bus()) {
        bus->read_timeout = read_timeout;
        bus->write_timeout = write_timeout;
    }
}

unsigned char get_timeouts(int *read_timeout, int *write_timeout)
{
    if (!open_bus())
        return 0;
    *read_timeout = bus->read_timeout;
    *write_timeout = bus->write_timeout;
    return 1;
}

void set_terminator(unsigned char terminator)
{
    if (!open_bus())
        return;
    if (terminator > 3)
        fail("invalid terminator %d: 0 none, 1 LF, 2 CR, 3 CR+LF", terminator);
    else
        bus->terminator = terminator;
}

unsigned char get_terminator(void)
{
    return open_bus() ? bus->terminator : 0;
}

void set_address(unsigned char address)
{
    if (!open_bus())
        return;
    if (address > 30)
        fail("invalid controller address %d: 0 to 30", address);
    else
        bus->address = address;
}

unsigned char get_address(void)
{
    return open_bus() ? bus->address : 0;
}

static void led(unsigned char state)
{
    static const char *names[] = { "off", "red", "green" };

    if (open_bus()) {
        bus->led = state;
        fprintf(stderr, "GPIB controller LED: %s\n", names[state]);
    }
}

void set_led_off(void)
{
    led(0);
}

void set_led_red(void)
{
    led(1);
}

void set_led_green(void)
{
    led(2);
}

/* write and read are also libc's names, so the stand-in's own calls go through these two. */
static void send(unsigned char address, const char *text)
{
    struct dmm *d = listener(address);

    if (d) {
        d->remote = 1;
        command(d, text);
        refresh(d);
    }
}

/* Returns and empties the output queue; an answer that waits for the measurement's end is
 * waited for up to the read timeout. */
static char *receive(unsigned char address)
{
    struct dmm *d = listener(address);
    char *answer;

    if (!d)
        return strdup("");
    if (!d->out[0] && d->answer) {
        double wait = d->measuring == 2 ? d->done_at - now_ms() : bus->read_timeout;
        struct timespec t;

        if (wait > bus->read_timeout)
            wait = bus->read_timeout;
        if (wait > 0) {
            t.tv_sec = (time_t)(wait / 1000);
            t.tv_nsec = (long)((wait - t.tv_sec * 1000.0) * 1e6);
            nanosleep(&t, NULL);
        }
        refresh(d);
    }
    if (!d->out[0]) {
        fail("read timeout: nothing to read from address %d", address);
        return strdup("");
    }
    answer = strdup(d->out);
    d->out[0] = 0;
    refresh(d);
    return answer;
}

void write(unsigned char address, const char *text)
{
    send(address, text);
}

char *read(unsigned char address)
{
    return receive(address);
}

char *query(unsigned char address, const char *text)
{
    send(address, text);
    return failed ? strdup("") : receive(address);
}

void device_clear(unsigned char address)
{
    struct dmm *d = listener(address);

    if (d) {
        d->out[0] = 0;
        d->answer = 0;
        refresh(d);
    }
}

void local(unsigned char address)
{
    struct dmm *d = listener(address);

    if (d)
        d->remote = 0;
}

unsigned char serial_poll(unsigned char address)
{
    struct dmm *d = listener(address);
    unsigned char status_byte;

    if (!d)
        return 0;
    status_byte = status(d) | (d->rqs ? 0x40 : 0);
    d->rqs = 0;
    return status_byte;
}

int srq_asserted(void)
{
    int asserted = 0;

    if (!open_bus())
        return 0;
    for (int i = 1; i <= 30; i++) {
        refresh(&bus->dmm[i]);
        asserted |= bus->dmm[i].rqs;
    }
    return asserted;
}

/* The address that two digits name, or -1. */
static int two_digits(const char *s)
{
    return s[0] >= '0' && s[0] <= '9' && s[1] >= '0' && s[1] <= '9' ? (s[0] - '0') * 10 + s[1] - '0' : -1;
}

/* Triggers each instrument of a list of two-digit addresses, such as "05" or "0522". */
void group_trigger(const char *addresses)
{
    size_t length = addresses ? strlen(addresses) : 0, i = 0;

    if (!open_bus())
        return;
    while (i < length && length % 2 == 0 && two_digits(addresses + i) >= 1 && two_digits(addresses + i) <= 30)
        i += 2;
    if (!length || i < length) {
        fail("invalid group trigger list \"%s\": two-digit addresses 01 to 30", addresses ? addresses : "");
        return;
    }
    for (i = 0; i < length; i += 2) {
        struct dmm *d = &bus->dmm[two_digits(addresses + i)];
        refresh(d);
        trigger(d);
        refresh(d);
    }
}
