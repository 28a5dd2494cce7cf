/* Stand-in for CoCreateGuid of Windows' OLE32.DLL: a new random GUID from libuuid. */
#include <uuid/uuid.h>

struct guid {
    unsigned int data1;
    unsigned short data2, data3;
    unsigned char data4[8];
};

/* The GUID's fields take the uuid's bytes in the order that its text shows them. */
int CoCreateGuid(struct guid *g)
{
    uuid_t u;
    uuid_generate_random(u);
    g->data1 = (unsigned)u[0] << 24 | (unsigned)u[1] << 16 | (unsigned)u[2] << 8 | u[3];
    g->data2 = (unsigned short)(u[4] << 8 | u[5]);
    g->data3 = (unsigned short)(u[6] << 8 | u[7]);
    for (int i = 0; i < 8; i++)
        g->data4[i] = u[8 + i];
    return 0; /* S_OK */
}
