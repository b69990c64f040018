/*
 * Stand-in for the licence library cmgsecure64 that SYVOLIA_NETWrapper.vb loads through DllImport.
 * There is no licence server here: every licence request is refused with
 * NOLICENSEDPRODUCTSATALL (9), and the refusal is written as a NUL-terminated message into the
 * buffer the wrapper hands to secure_setoutput. Built by .ci/run into libcmgsecure64.so beside
 * DataImporter.exe. It has no key and no switch that grants a licence.
 */
#include <string.h>

#define NOLICENSEDPRODUCTSATALL 9

static char *output_buffer = 0;
static unsigned int output_length = 0;

static int refuse(void)
{
    static const char message[] = "No licence server is available: no product is licensed.";
    if (output_buffer && output_length > 0) {
        strncpy(output_buffer, message, output_length - 1);
        output_buffer[output_length - 1] = '\0';
    }
    return NOLICENSEDPRODUCTSATALL;
}

int secure_identify(const char *name, const char *version, unsigned int name_length,
                    unsigned int version_length)
{
    (void)name; (void)version; (void)name_length; (void)version_length;
    return 0;
}

int secure_setoutput(unsigned int *output_type, char *buffer, unsigned int length)
{
    (void)output_type;
    output_buffer = buffer;
    output_length = length;
    if (buffer && length > 0)
        buffer[0] = '\0';
    return 0;
}

int secure_getresources(float *multiplier, unsigned int *grid_blocks, unsigned int *threads,
                        unsigned int *wells, unsigned int *wait_time, unsigned int *options,
                        unsigned int *handshake1, unsigned int *handshake2)
{
    (void)multiplier; (void)grid_blocks; (void)threads; (void)wells; (void)wait_time;
    (void)options; (void)handshake1; (void)handshake2;
    return refuse();
}

int secure_update(unsigned int *handshake)
{
    (void)handshake;
    return refuse();
}

int secure_release(void)
{
    return 0;
}
