/*
 * Stand-in for the native library cm_nbmx100 and the battery-manager chip behind it.
 *
 * The real library and its chip can't be had here. This small replacement exports the calls that
 * mvc makes (NBM_Imports.vb) and does their work on a simulated chip: a model of 64 eight-bit
 * registers with the parameters as bit fields, an interface that opens on the first poll, a chip
 * that charges and discharges its storage capacitor one step per read, and MIF files.
 *
 * The environment variable CM_NBMX100_CHIP picks the chip on each poll: a cm_chipType name
 * (Nbm7100A, the default, Nbm7100B, Nbm5100A, Nbm5100B, open5100, closed5100), "none" for an
 * interface with no chip, or "unplugged" for no interface at all.
 *
 * Strings cross as UTF-16 (uint16_t), Booleans as 4-byte ints, enums as int32.
 */
#include <errno.h>
#include <stdint.h>
#include <stdio.h>
#include <stdlib.h>
#include <string.h>
#include <strings.h>

#define EXPORT __attribute__((visibility("default")))
#define REGS 64

enum { Ok = 0, cm_badParam, cm_badAddress, cm_readErr, cm_writeErr, NoIfx, NoDrv, NoCon, Mem, Io,
       cm_unknown, cm_count, cmIllegalName, cmFailed, cmBadHeader, cmBadDimension, cmOpenError };
enum { ev_dataChanged = 0, ev_ifxDisconnect, ev_ifxConnect, ev_devDisconnect, ev_devConnect,
       ev_defaultChanged, ev_updateFlagChanged, ev_definitionChanged, ev_readabilityChanged,
       ev_writabilityChanged, ev_chipTypeChanged };
enum { no_chip = -1, Nbm7100A = 0, Nbm7100B, Nbm5100A, Nbm5100B, ct_count };
enum { cat_state = 0, cat_control, cat_count };
enum { g_none = 0, g_statusInfo, g_charge, g_optimzer, g_modes, g_output, g_battery, g_count };
enum { dh_none = 0, dh_list, dh_number, LedOrangeGreen, LedOrangeRed, LedOrangeYellow, LedRedGreen,
       LedGreenRed, LedGreenYellow, LedYellowGreen, LedYellowRed, LedRedYellow, dh_checkbox,
       dh_buttonNO, dh_buttonNC, dh_label, dh_trackbar };
#define SHIFT 0x10000u
#define CTRL 0x20000u

typedef void (*notify_fn)(uint32_t param, int32_t event);

typedef struct {
    const char *name, *caption, *description;
    int group, row, hint;
    uint8_t reg, shift, bits;
    const char *values;     /* value texts separated by '|'; NULL for a number shown by fmt */
    const char *values5100; /* the 5100 family's texts where they differ */
    const char *fmt;
    unsigned def;
    int readable, writable, volatile_; /* volatile_: the chip changes it itself */
    const char *key;
    unsigned modifier;
} param_t;

#define OFF_ON "Off|On"
static const param_t params[] = {
    {"", "", "", g_none, 0, dh_none, 0, 0, 0, NULL, NULL, "%u", 0, 0, 0, 0, "", 0},
    {"ready", "Ready", "The storage capacitor is charged and the output is on.", g_statusInfo, 0,
     LedRedGreen, 0x00, 0, 1, OFF_ON, NULL, NULL, 0, 1, 0, 1, "", 0},
    {"alarm", "Alarm", "The storage capacitor is depleted.", g_statusInfo, 1, LedOrangeRed, 0x00,
     1, 1, OFF_ON, NULL, NULL, 0, 1, 0, 1, "", 0},
    {"ew", "Early warning", "The storage level fell below the early warning level.", g_statusInfo,
     2, LedOrangeYellow, 0x00, 2, 1, OFF_ON, NULL, NULL, 0, 1, 0, 1, "", 0},
    {"chipRev", "Revision", "The chip's revision.", g_statusInfo, 3, dh_label, 0x01, 0, 4, NULL,
     NULL, "Revision %u", 0, 1, 0, 1, "", 0},
    {"fuelGauge", "Fuel gauge", "How full the storage capacitor is.", g_battery, 0, dh_label, 0x02,
     0, 7, NULL, NULL, "%u %%", 0, 1, 0, 1, "", 0},
    {"actVcap", "Capacitor voltage", "The capacitor voltage as the chip measures it.", g_battery, 1,
     dh_number, 0x03, 0, 8, NULL, NULL, "0x%02X", 0, 1, 0, 1, "", 0},
    {"profile", "Charge profile", "How the capacitor is charged.", g_charge, 0, dh_list, 0x10, 0,
     1, "Fixed voltage|Adaptive", NULL, NULL, 1, 1, 1, 0, "", 0},
    {"Vfix", "Fixed voltage", "The voltage the capacitor is charged to with a fixed profile.",
     g_charge, 1, dh_list, 0x11, 0, 4,
     "2.0 V|2.2 V|2.4 V|2.6 V|2.8 V|3.0 V|3.2 V|3.4 V|3.6 V|3.8 V|4.0 V|4.2 V|4.4 V|4.6 V|4.8 V|5.0 V",
     "3.0 V|3.3 V|3.6 V|4.0 V", NULL, 3, 1, 1, 0, "", 0},
    {"cghCur", "Charge current", "The current the capacitor is charged with.", g_charge, 2, dh_list,
     0x10, 4, 2, "2 mA|4 mA|8 mA|16 mA", "1 mA|2 mA|4 mA|8 mA", NULL, 2, 1, 1, 0, "", 0},
    {"onDemand", "On demand", "Charges the capacitor and switches the output on when it is full.",
     g_charge, 3, dh_checkbox, 0x12, 0, 1, OFF_ON, NULL, NULL, 0, 1, 1, 1, "F2", 0},
    {"Vset", "Output voltage", "The voltage of the output.", g_output, 0, dh_list, 0x13, 0, 3,
     "1.8 V|2.0 V|2.2 V|2.5 V|2.8 V|3.0 V|3.3 V|3.6 V", "1.2 V|1.5 V|1.8 V|2.0 V|2.5 V|2.8 V|3.0 V|3.3 V",
     NULL, 6, 1, 1, 0, "", 0},
    {"Vdhconf", "Output when off", "What the output does while it is switched off.", g_output, 1,
     dh_list, 0x13, 4, 1, "Pulled down|High-Z", NULL, NULL, 0, 1, 1, 0, "", 0},
    {"forceActState", "Force active", "Keeps the output on, fed from the capacitor.", g_output, 2,
     dh_checkbox, 0x12, 1, 1, OFF_ON, NULL, NULL, 0, 1, 1, 1, "F3", CTRL},
    {"batConn", "Battery switch", "Disconnects the battery.", g_output, 3, dh_buttonNC, 0x12, 2, 1,
     "Disconnect|Connected", NULL, NULL, 1, 1, 1, 0, "", 0},
    {"ewEna", "Early warning", "Reports when the storage level falls below the warning level.",
     g_modes, 0, dh_checkbox, 0x14, 0, 1, OFF_ON, NULL, NULL, 0, 1, 1, 0, "F4", SHIFT},
    {"ewVoltLvl", "Warning level", "The storage level below which the early warning is given.",
     g_modes, 1, dh_list, 0x14, 4, 4,
     "10 %|15 %|20 %|25 %|30 %|35 %|40 %|45 %|50 %|55 %|60 %|65 %|70 %|75 %|80 %|85 %",
     "30 %|40 %|50 %|60 %", NULL, 2, 1, 1, 0, "", 0},
    {"clrAlarm", "Clear alarm", "Clears the alarm.", g_modes, 2, dh_buttonNO, 0x14, 1, 1,
     "Idle|Clear", NULL, NULL, 0, 1, 1, 0, "", 0},
    {"optMode", "Optimizer", "How the optimizer trades speed for energy.", g_optimzer, 0, dh_list,
     0x15, 0, 2, "Off|Balanced|Max. energy", NULL, NULL, 1, 1, 1, 0, "", 0},
    {"Vtrim", "Voltage trim", "Trims the output voltage.", g_optimzer, 1, dh_number, 0x16, 0, 8,
     NULL, NULL, "0x%02X", 0x80, 1, 1, 0, "", 0},
    {"unlockKey", "Unlock key", "Unlocks the trim registers; it can't be read back.", g_optimzer, 2,
     dh_number, 0x17, 0, 8, NULL, NULL, "0x%02X", 0, 0, 1, 0, "", 0},
};
#define NPARAMS (sizeof params / sizeof params[0])

static const char *const category_names[cat_count] = {"Status", "Settings"};
static const char *const group_names[g_count] = {"", "Chip status", "Charging", "Optimizer",
                                                 "Early warning", "Output", "Storage"};
/* Each group's category and its slot (column, row) there. */
static const int group_cat[g_count] = {-1, cat_state, cat_control, cat_control, cat_control,
                                       cat_control, cat_state};
static const int group_col[g_count] = {0, 0, 0, 1, 0, 1, 1};
static const int group_row[g_count] = {0, 0, 0, 1, 1, 0, 0};
static const char *const chip_names[ct_count] = {"NBM7100A", "NBM7100B", "NBM5100A", "NBM5100B"};

static uint8_t model[REGS], chip[REGS], pending[REGS];
static int chip_type = no_chip;      /* the model's type */
static int ifx_open, dev_found, dev_type;
static int level;                    /* storage level of the simulated chip, 0 to 100 */
static uint32_t log_mask;
static int notify_on = 1;
static notify_fn listeners[8];

/* ---- helpers ---- */

static void notify(uint32_t param, int event)
{
    if (!notify_on)
        return;
    notify_fn copy[8];
    memcpy(copy, listeners, sizeof copy); /* a handler may register or unregister */
    for (int i = 0; i < 8; i++)
        if (copy[i])
            copy[i](param, event);
}

static int put(uint16_t *dst, long size, const char *src)
{
    if (!dst || size <= 0)
        return cm_badParam;
    long i = 0;
    for (; src[i] && i < size - 1; i++)
        dst[i] = (unsigned char)src[i];
    dst[i] = 0;
    return Ok;
}

static int valid(uint32_t p) { return p > 0 && p < NPARAMS; }

static const char *list_of(const param_t *p)
{
    return (chip_type >= Nbm5100A && p->values5100) ? p->values5100 : p->values;
}

static unsigned value_count(const param_t *p)
{
    const char *s = list_of(p);
    if (!s)
        return 1u << p->bits;
    unsigned n = 1;
    for (; *s; s++)
        n += *s == '|';
    return n;
}

/* Text of value i into buf; 0 when i is past the list. */
static int value_text(const param_t *p, unsigned i, char *buf, size_t sz)
{
    const char *s = list_of(p);
    if (i >= value_count(p))
        return 0;
    if (!s) {
        snprintf(buf, sz, p->fmt, i);
        return 1;
    }
    for (; i; s++)
        i -= *s == '|';
    size_t n = strcspn(s, "|");
    if (n >= sz)
        n = sz - 1;
    memcpy(buf, s, n);
    buf[n] = 0;
    return 1;
}

static unsigned field(const uint8_t *regs, const param_t *p)
{
    return (regs[p->reg] >> p->shift) & ((1u << p->bits) - 1);
}

static void set_field(uint8_t *regs, const param_t *p, unsigned v)
{
    uint8_t mask = (uint8_t)(((1u << p->bits) - 1) << p->shift);
    regs[p->reg] = (uint8_t)((regs[p->reg] & ~mask) | ((v << p->shift) & mask));
}

static int reg_flag(int addr, int which) /* which: 0 readable, 1 writable, 2 read by readReadOnly */
{
    int any = 0, flag = 0;
    for (unsigned i = 1; i < NPARAMS; i++) {
        if (params[i].reg != addr)
            continue;
        any = 1;
        flag |= which == 0 ? params[i].readable
              : which == 1 ? params[i].writable
                           : !params[i].writable || params[i].volatile_;
    }
    return any ? flag : which != 2;
}

/* Reports that the pending flag of a register's parameters flipped. */
static void flag_changed(int addr)
{
    for (unsigned i = 1; i < NPARAMS; i++)
        if (params[i].reg == addr)
            notify(i, ev_updateFlagChanged);
}

/* Puts a new value into a model register and reports what that changed. */
static void model_store(int addr, uint8_t value, int mark_pending)
{
    uint8_t old[REGS];
    memcpy(old, model, sizeof old);
    int was = pending[addr];
    model[addr] = value;
    pending[addr] = mark_pending;
    for (unsigned i = 1; i < NPARAMS; i++) {
        if (params[i].reg == addr && field(old, &params[i]) != field(model, &params[i])) {
            if (log_mask & 16)
                fprintf(stderr, "cm model: %s = %u\n", params[i].name, field(model, &params[i]));
            notify(i, ev_dataChanged);
        }
    }
    if (pending[addr] != was)
        flag_changed(addr);
}

static void clear_pending(int addr)
{
    if (pending[addr]) {
        pending[addr] = 0;
        flag_changed(addr);
    }
}

static const param_t *named(const char *name)
{
    for (unsigned i = 1; i < NPARAMS; i++)
        if (!strcmp(params[i].name, name))
            return &params[i];
    return NULL;
}

/* ---- the simulated chip ---- */

static void chip_reset(void)
{
    memset(chip, 0, sizeof chip);
    for (unsigned i = 1; i < NPARAMS; i++)
        set_field(chip, &params[i], params[i].def);
    level = 0;
}

static void chip_write(int addr, uint8_t value)
{
    if (log_mask & 8)
        fprintf(stderr, "cm com: write 0x%02X = 0x%02X\n", addr, value);
    chip[addr] = value;
    const param_t *clr = named("clrAlarm");
    if (field(chip, clr)) { /* a command bit: it clears the alarm and itself */
        set_field(chip, named("alarm"), 0);
        set_field(chip, clr, 0);
    }
}

/* One step of the charge cycle, taken at each read of the read-only registers. */
static void chip_step(void)
{
    const param_t *on_demand = named("onDemand"), *active = named("forceActState");
    const param_t *ew_ena = named("ewEna"), *ew_level = named("ewVoltLvl");
    if (field(chip, active)) {
        level = level > 1 ? level - 1 : 0;
        char text[32];
        int threshold = value_text(ew_level, field(chip, ew_level), text, sizeof text) ? atoi(text) : 0;
        if (field(chip, ew_ena) && level < threshold)
            set_field(chip, named("ew"), 1);
        if (level == 0) {
            set_field(chip, named("alarm"), 1);
            set_field(chip, named("ready"), 0);
            set_field(chip, active, 0);
            set_field(chip, on_demand, 0);
        }
    } else if (field(chip, on_demand)) {
        level = level < 98 ? level + 2 : 100;
        set_field(chip, named("alarm"), 0);
        set_field(chip, named("ew"), 0);
        if (level == 100) {
            set_field(chip, named("ready"), 1);
            set_field(chip, active, 1);
        }
    }
    set_field(chip, named("fuelGauge"), (unsigned)level);
    set_field(chip, named("actVcap"), (unsigned)(level * 255 / 100));
    set_field(chip, named("chipRev"), dev_type >= Nbm5100A ? 1 : 2);
}

/* The chip that CM_NBMX100_CHIP names: a type, -2 for none, -3 for no interface. */
static int chip_wanted(void)
{
    static const char *const names[] = {"Nbm7100A", "Nbm7100B", "Nbm5100A", "Nbm5100B", "open5100",
                                        "closed5100", "none", "unplugged"};
    static const int types[] = {Nbm7100A, Nbm7100B, Nbm5100A, Nbm5100B, Nbm5100A, Nbm5100B, -2, -3};
    const char *env = getenv("CM_NBMX100_CHIP");
    if (env)
        for (unsigned i = 0; i < sizeof types / sizeof types[0]; i++)
            if (!strcasecmp(env, names[i]))
                return types[i];
    return Nbm7100A;
}

static int set_chip_type(int type)
{
    if (type < no_chip || type >= ct_count)
        return cm_badParam;
    if (type != chip_type) {
        chip_type = type;
        notify((uint32_t)type, ev_chipTypeChanged);
    }
    return Ok;
}

/* Opens the interface and finds the chip, or notices that they went. */
static int poll(void)
{
    int wanted = chip_wanted();
    if (dev_found && wanted != dev_type) {
        dev_found = 0;
        notify(0, ev_devDisconnect);
    }
    if (ifx_open && wanted == -3) {
        ifx_open = 0;
        notify(0, ev_ifxDisconnect);
    }
    if (wanted == -3)
        return NoIfx;
    if (!ifx_open) {
        ifx_open = 1;
        notify(0, ev_ifxConnect);
    }
    if (wanted == -2)
        return NoCon;
    if (!dev_found) {
        dev_found = 1;
        dev_type = wanted;
        chip_reset();
        set_chip_type(wanted);
        notify(0, ev_devConnect);
    }
    return Ok;
}

static void read_reg(int addr)
{
    if (log_mask & 8)
        fprintf(stderr, "cm com: read 0x%02X = 0x%02X\n", addr, chip[addr]);
    if (!pending[addr])
        model_store(addr, chip[addr], 0);
}

static int read_where(int which)
{
    int r = poll();
    if (r != Ok)
        return r;
    chip_step();
    for (int a = 0; a < REGS; a++)
        if (reg_flag(a, which))
            read_reg(a);
    return Ok;
}

static int write_where(int all)
{
    int r = poll();
    if (r != Ok)
        return r;
    for (int a = 0; a < REGS; a++) {
        if ((all || pending[a]) && reg_flag(a, 1))
            chip_write(a, model[a]);
        clear_pending(a);
    }
    return Ok;
}

/* ---- set-up and notifications ---- */

EXPORT void cm_init(uint32_t mask)
{
    log_mask = mask;
    memset(listeners, 0, sizeof listeners);
    notify_on = 1;
    chip_type = no_chip;
    ifx_open = dev_found = 0;
    chip_reset();
    memcpy(model, chip, sizeof model);
    memset(pending, 0, sizeof pending);
}

EXPORT void cm_registerNotification(notify_fn fn)
{
    for (int i = 0; i < 8; i++)
        if (listeners[i] == fn)
            return;
    for (int i = 0; i < 8; i++)
        if (!listeners[i]) {
            listeners[i] = fn;
            return;
        }
}

EXPORT void cm_unregisterNotification(notify_fn fn)
{
    for (int i = 0; i < 8; i++)
        if (listeners[i] == fn)
            listeners[i] = NULL;
}

EXPORT void cm_notificationsEnabled(int32_t enabled) { notify_on = enabled != 0; }

/* ---- the parameters' definitions ---- */

EXPORT uint32_t cm_getParameterCount(void) { return NPARAMS; }

#define TEXT_GETTER(fn, member)                                                                   \
    EXPORT int32_t fn(uint32_t p, uint16_t *str, int32_t size)                                    \
    {                                                                                             \
        return valid(p) ? put(str, size, params[p].member) : cm_badParam;                         \
    }
TEXT_GETTER(cm_getParameter, name)
TEXT_GETTER(cm_getCaption, caption)
TEXT_GETTER(cm_getDescription, description)

EXPORT int32_t cm_getParamDetails(uint32_t p, uint16_t *str, int32_t size)
{
    if (!valid(p))
        return cm_badParam;
    char buf[256];
    snprintf(buf, sizeof buf, "%s (%s): %s\r\nRegister 0x%02X, bits %u to %u, default %u.",
             params[p].caption, params[p].name, params[p].description, params[p].reg,
             params[p].shift, params[p].shift + params[p].bits - 1, params[p].def);
    return put(str, size, buf);
}

EXPORT int32_t cm_getParamCategory(uint32_t p, int32_t *cat)
{
    if (!valid(p))
        return cm_badParam;
    *cat = group_cat[params[p].group];
    return Ok;
}

EXPORT int32_t cm_getParamGroup(uint32_t p, int32_t *grp)
{
    if (!valid(p))
        return cm_badParam;
    *grp = params[p].group;
    return Ok;
}

EXPORT int32_t cm_getParamGroupPosition(uint32_t p, uint16_t *pos)
{
    if (!valid(p))
        return cm_badParam;
    *pos = (uint16_t)params[p].row;
    return Ok;
}

EXPORT int32_t cm_getGroupParamCount(int32_t cat, int32_t grp, uint16_t *count)
{
    if (grp <= g_none || grp >= g_count || group_cat[grp] != cat)
        return cm_badParam;
    *count = 0;
    for (unsigned i = 1; i < NPARAMS; i++)
        *count += params[i].group == grp;
    return Ok;
}

EXPORT int32_t cm_getCategory(int32_t cat, uint16_t *str, int32_t size)
{
    return cat >= 0 && cat < cat_count ? put(str, size, category_names[cat]) : cm_badParam;
}

EXPORT int32_t cm_getGroup(int32_t grp, uint16_t *str, int32_t size)
{
    return grp >= 0 && grp < g_count ? put(str, size, group_names[grp]) : cm_badParam;
}

EXPORT int32_t cm_getGroupLocation(int32_t cat, int32_t grp, uint32_t *col, uint32_t *row)
{
    if (grp <= g_none || grp >= g_count || group_cat[grp] != cat)
        return cm_badParam;
    *col = (uint32_t)group_col[grp];
    *row = (uint32_t)group_row[grp];
    return Ok;
}

EXPORT int32_t cm_getDisplayHint(uint32_t p) { return valid(p) ? params[p].hint : dh_none; }

EXPORT uint32_t cm_getValueCount(uint32_t p) { return valid(p) ? value_count(&params[p]) : 0; }

EXPORT int32_t cm_getParamValueText(uint32_t p, uint32_t index, uint16_t *str, int32_t size)
{
    char buf[64];
    if (!valid(p) || !value_text(&params[p], index, buf, sizeof buf))
        return cm_badParam;
    return put(str, size, buf);
}

EXPORT uint32_t cm_getDefaultValue(uint32_t p) { return valid(p) ? params[p].def : 0; }
EXPORT int32_t cm_getReadable(uint32_t p) { return valid(p) && params[p].readable; }
EXPORT int32_t cm_getWritable(uint32_t p) { return valid(p) && params[p].writable; }

EXPORT int32_t cm_getShortcut(uint32_t p, uint16_t *key, uint32_t *modifier)
{
    if (!valid(p))
        return cm_badParam;
    *modifier = params[p].modifier;
    return put(key, 16, params[p].key);
}

/* ---- the parameters' values in the model ---- */

EXPORT int32_t cm_getParamCurValue(uint32_t p, uint32_t *value)
{
    if (!valid(p))
        return cm_badParam;
    *value = field(model, &params[p]);
    return Ok;
}

EXPORT int32_t cm_setParamCurValue(uint32_t p, uint32_t value)
{
    if (!valid(p) || !params[p].writable || value >= value_count(&params[p]))
        return cm_badParam;
    uint8_t regs[REGS];
    memcpy(regs, model, sizeof regs);
    set_field(regs, &params[p], value);
    if (regs[params[p].reg] != model[params[p].reg])
        model_store(params[p].reg, regs[params[p].reg], 1);
    return Ok;
}

EXPORT int32_t cm_getParamCurValueAsText(uint32_t p, uint16_t *str, int32_t size)
{
    char buf[64];
    if (!valid(p) || !value_text(&params[p], field(model, &params[p]), buf, sizeof buf))
        return cm_badParam;
    return put(str, size, buf);
}

/* Takes a value's text, or a number (decimal or 0x..). */
EXPORT int32_t cm_setParamCurValueAsText(uint32_t p, const uint16_t *text)
{
    char s[64], buf[64];
    size_t n = 0;
    if (!valid(p) || !text)
        return cm_badParam;
    for (; text[n] && n < sizeof s - 1; n++)
        s[n] = text[n] < 128 ? (char)text[n] : '?';
    s[n] = 0;
    for (unsigned i = 0; i < value_count(&params[p]); i++)
        if (value_text(&params[p], i, buf, sizeof buf) && !strcasecmp(buf, s))
            return cm_setParamCurValue(p, i);
    char *end;
    unsigned long v = strtoul(s, &end, 0);
    if (!*s || *end)
        return cm_badParam;
    return cm_setParamCurValue(p, (uint32_t)v);
}

EXPORT int32_t cm_getUpdateState(uint32_t p) { return valid(p) && pending[params[p].reg]; }

EXPORT int32_t cm_modelIsUpdated(void)
{
    for (int a = 0; a < REGS; a++)
        if (pending[a])
            return 1;
    return 0;
}

EXPORT void cm_ResetChangedState(void)
{
    for (int a = 0; a < REGS; a++)
        clear_pending(a);
}

/* ---- registers and the transfers to and from the chip ---- */

EXPORT int32_t cm_readAll(void) { return read_where(0); }
EXPORT int32_t cm_readReadOnly(void) { return read_where(2); }
EXPORT int32_t cm_writeAllChanges(void) { return write_where(0); }
EXPORT int32_t cm_writeAll(void) { return write_where(1); }

EXPORT int32_t cm_readRegister(uint8_t addr)
{
    if (addr >= REGS)
        return cm_badAddress;
    int r = poll();
    if (r != Ok)
        return r;
    if (!reg_flag(addr, 0))
        return cm_readErr;
    read_reg(addr);
    return Ok;
}

EXPORT int32_t cm_writeRegister(uint8_t addr)
{
    if (addr >= REGS)
        return cm_badAddress;
    int r = poll();
    if (r != Ok)
        return r;
    if (!reg_flag(addr, 1))
        return cm_writeErr;
    chip_write(addr, model[addr]);
    clear_pending(addr);
    return Ok;
}

EXPORT int32_t cm_setRegister(uint8_t addr, uint32_t value)
{
    if (addr >= REGS || value > 0xFF)
        return cm_badAddress;
    if (model[addr] != value)
        model_store(addr, (uint8_t)value, 1);
    return Ok;
}

EXPORT uint8_t cm_getRegisterValue(int32_t addr) { return addr >= 0 && addr < REGS ? model[addr] : 0; }
EXPORT int32_t cm_isRegReadable(uint8_t addr) { return addr < REGS && reg_flag(addr, 0); }
EXPORT int32_t cm_isRegWritable(uint8_t addr) { return addr < REGS && reg_flag(addr, 1); }

EXPORT int32_t cm_getRegisterCount(uint32_t p, int32_t *count)
{
    if (p >= NPARAMS)
        return cm_badParam;
    *count = p == 0 ? REGS : 1;
    return Ok;
}

/* ---- memory initialization files ---- */

static char *utf8_name(const uint16_t *name, char *buf, size_t sz)
{
    size_t n = 0;
    for (; name && *name && n + 4 < sz; name++) {
        unsigned c = *name;
        if (c < 0x80) {
            buf[n++] = (char)c;
        } else if (c < 0x800) {
            buf[n++] = (char)(0xC0 | c >> 6);
            buf[n++] = (char)(0x80 | (c & 0x3F));
        } else {
            buf[n++] = (char)(0xE0 | c >> 12);
            buf[n++] = (char)(0x80 | ((c >> 6) & 0x3F));
            buf[n++] = (char)(0x80 | (c & 0x3F));
        }
    }
    buf[n] = 0;
    return buf;
}

EXPORT int32_t cm_writeMIF(const uint16_t *file)
{
    char name[4096];
    if (!*utf8_name(file, name, sizeof name))
        return cmIllegalName;
    FILE *f = fopen(name, "w");
    if (!f)
        return cmOpenError;
    int bad = fprintf(f, "WIDTH=8;\nDEPTH=%d;\n\nADDRESS_RADIX=HEX;\nDATA_RADIX=HEX;\n\nCONTENT BEGIN\n",
                      REGS) < 0;
    for (int a = 0; a < REGS; a++)
        bad |= fprintf(f, "\t%02X : %02X;\n", a, model[a]) < 0;
    bad |= fprintf(f, "END;\n") < 0;
    bad |= fclose(f) != 0;
    return bad ? Mem : Ok;
}

/* Reads a MIF into the model as pending changes; nothing changes unless the whole file reads. */
EXPORT int32_t cm_readMIF(const uint16_t *filename, uint32_t *err_ref)
{
    char name[4096], line[256], key[32], value[32];
    uint8_t regs[REGS];
    int width = 0, depth = 0, content = 0, ended = 0;
    unsigned nr = 0;
    if (!*utf8_name(filename, name, sizeof name))
        return cmIllegalName;
    FILE *f = fopen(name, "r");
    if (!f) {
        *err_ref = (uint32_t)errno;
        return cmOpenError;
    }
    memcpy(regs, model, sizeof regs);
    int r = Ok;
    while (r == Ok && !ended && fgets(line, sizeof line, f)) {
        nr++;
        char *s = line + strspn(line, " \t");
        s[strcspn(s, "\r\n")] = 0;
        if (!*s || !strncmp(s, "--", 2))
            continue;
        unsigned addr, data;
        char end;
        if (content) {
            if (!strcasecmp(s, "END;"))
                ended = 1;
            else if (sscanf(s, "%x : %x%c", &addr, &data, &end) != 3 || end != ';' || data > 0xFF) {
                *err_ref = nr;
                r = cmFailed;
            } else if (addr >= REGS) {
                *err_ref = addr;
                r = cm_badAddress;
            } else {
                regs[addr] = (uint8_t)data;
            }
        } else if (!strcasecmp(s, "CONTENT BEGIN")) {
            content = 1;
            if (width != 8 || depth != REGS)
                r = width && depth ? cmBadDimension : cmBadHeader;
        } else if (sscanf(s, " %31[A-Za-z_] = %31[0-9A-Za-z] ;%c", key, value, &end) != 2) {
            r = cmBadHeader;
        } else if (!strcasecmp(key, "WIDTH")) {
            width = atoi(value);
        } else if (!strcasecmp(key, "DEPTH")) {
            depth = atoi(value);
        } else if ((strcasecmp(key, "ADDRESS_RADIX") && strcasecmp(key, "DATA_RADIX")) ||
                   strcasecmp(value, "HEX")) {
            r = cmBadHeader;
        }
    }
    if (r == Ok && ferror(f)) {
        *err_ref = (uint32_t)errno;
        r = Io;
    } else if (r == Ok && !ended) {
        *err_ref = nr;
        r = content ? cmFailed : cmBadHeader;
    }
    fclose(f);
    if (r == Ok)
        for (int a = 0; a < REGS; a++)
            if (regs[a] != model[a])
                model_store(a, regs[a], 1);
    return r;
}

/* ---- the chip type, the interface and the device ---- */

EXPORT int32_t cm_getChipType(void) { return chip_type; }
EXPORT int32_t cm_setChipType(int32_t type) { return set_chip_type(type); }

EXPORT int32_t cm_getChipName(uint16_t *name, uint32_t size)
{
    return put(name, size, chip_type >= 0 ? chip_names[chip_type] : "");
}

EXPORT int32_t cm_getComReady(void) { return poll(); }

EXPORT int32_t cm_getInterfaceInfo(uint16_t *text, uint32_t size)
{
    return put(text, size, ifx_open ? "USB-I2C bridge (stand-in), serial SIM-0001" : "Disconnected");
}

EXPORT int32_t cm_getDeviceInfo(uint16_t *text, uint32_t size)
{
    char buf[64];
    if (!dev_found)
        return put(text, size, "No device connected");
    snprintf(buf, sizeof buf, "%s, I2C, address 0x2E", chip_names[dev_type]);
    return put(text, size, buf);
}
