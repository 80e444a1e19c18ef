/* Stand-in for the phone suite's native InfoEncript.dll: InfoEncrypt writes each byte of the input,
 * xor 0x5A, as two upper-case hex digits; InfoDecrypt reverses it. isNeedRandom is not used.
 * The output buffers hold 1024 characters (SettingForm's StringBuilder). */
#include <stdio.h>
#include <string.h>

#define OUTPUT_SIZE 1024

int InfoEncrypt(const char *input, char *output, int isNeedRandom)
{
	size_t i, n = strlen(input);
	(void) isNeedRandom;
	if (n * 2 >= OUTPUT_SIZE) n = (OUTPUT_SIZE - 1) / 2;
	for (i = 0; i < n; i++)
		sprintf(output + i * 2, "%02X", (unsigned char) input[i] ^ 0x5A);
	output[n * 2] = '\0';
	return 0;
}

int InfoDecrypt(const char *input, char *output)
{
	size_t i, n = strlen(input) / 2;
	unsigned int byte;
	for (i = 0; i < n && sscanf(input + i * 2, "%2X", &byte) == 1; i++)
		output[i] = (char) (byte ^ 0x5A);
	output[i] = '\0';
	return 0;
}
