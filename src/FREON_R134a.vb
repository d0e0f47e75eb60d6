''' <summary>
''' Looks up saturated R134a properties in a one-degree table running from -20 to 90 and writes
''' them, converted, into the AriType.Aridata record passed in. HeatOrCool picks the path. A value
''' of 2 reads the TE row together with the TE + 1, TE + 5 and TU rows, and any other value reads
''' the TE row and the TE - 1 row, then adds a superheat term from TU. Both paths then derive a
''' design pressure, reject it above 32, raise it to at least 10, and search the table upward for
''' TempMax, the highest row whose pressure stays below it. A temperature or pressure out of range
''' takes an early exit that zeroes the outputs, sets ErCode and ErMesg, and marks PreMax and
''' TempMax with "&gt;&gt;". Besides the record, the routine writes PressFreon, PsPrj and TsPrj, and
''' sets publicPrezzi.ExtraPED to 0 on every error exit.
''' </summary>
Module FREON_R134a

    ''' <summary>
    ''' ARI is both input and output. TE, TU, HeatOrCool, FluidSaturTemp and Dati.Ricircolo are
    ''' read, and the property, enthalpy, pressure and error fields are overwritten in place, so the
    ''' caller reads its results from the same record. FluidSaturTemp is read here and never
    ''' computed, so it has to hold a value before the call.
    ''' </summary>
    Public Sub R134a_ThermCaract(ByRef ARI As AriType.Aridata)

        ' La libreria è comprensiva delle due isoterme vicine TU e TE
        ' richiama la cartella dati del refrigerante specificato
        ' e genera i dati esistenti o pari a zero
        ' Questa è la versione definitiva ( 28/10/2015 )

        Dim CondLiq, CpGas, CpLiq As Single
        Dim FreonDataMaa, FreonDataUp, FreonDataUM, FreonDataPs, FreonDataUMa As String
        Dim EntLiq, EntGas, EntLiqU, TempEMin, DensGas, DensLiq, TempUMax, PressSat, PressSatUp, PresLoop As Single

        ' Row i holds the values at i - 21 degrees, so rows 1 to 111 cover -20 to 90 in one-degree
        ' steps, and temperature T sits at index T + 21 (0 is row 21). Slot 0 and slots 112 to 150
        ' are never filled, and the whole table is rebuilt on every call.
        Dim rArray(150) As String
        ' Fields are read later by fixed character position, not by splitting on commas. Column 1
        ' is read as temperature, 11 as pressure, 21 and 31 as liquid and gas density, 41 and 51
        ' as liquid and gas enthalpy, 81 and 91 as liquid and gas Cp, 101 as liquid conductivity,
        ' and 121 and 131 as liquid and gas viscosity. Every row must keep exactly this spacing,
        ' or the reads pick up the wrong digits.
        rArray(1) = "-20.00  , 0.13273 , 1358.3 ,  6.7845 ,  173.64 ,  386.55 ,  0.90025 , 1.7413 ,  1.2930 ,  0.81580 , 101.07 ,  9.8164 ,  347.58 ,  9.9995"
        rArray(2) = "-19.00  , 0.13857 , 1355.2 ,  7.0662 ,  174.93 ,  387.17 ,  0.90534 , 1.7404 ,  1.2952 ,  0.81948 , 100.61 ,  9.8996 ,  342.81 ,  10.036"
        rArray(3) = "-18.00  , 0.14460 , 1352.1 ,  7.3571 ,  176.23 ,  387.79 ,  0.91042 , 1.7396 ,  1.2973 ,  0.82320 , 100.14 ,  9.9830 ,  338.12 ,  10.072"
        rArray(4) = "-17.00  , 0.15084 , 1349.0 ,  7.6574 ,  177.53 ,  388.40 ,  0.91549 , 1.7387 ,  1.2995 ,  0.82695 , 99.684 ,  10.067 ,  333.52 ,  10.108"
        rArray(5) = "-16.00  , 0.15728 , 1345.9 ,  7.9673 ,  178.83 ,  389.02 ,  0.92054 , 1.7379 ,  1.3017 ,  0.83075 , 99.225 ,  10.150 ,  329.00 ,  10.144"
        rArray(6) = "-15.00  , 0.16394 , 1342.8 ,  8.2870 ,  180.14 ,  389.63 ,  0.92559 , 1.7371 ,  1.3040 ,  0.83458 , 98.767 ,  10.234 ,  324.56 ,  10.181"
        rArray(7) = "-14.00  , 0.17082 , 1339.7 ,  8.6168 ,  181.44 ,  390.24 ,  0.93062 , 1.7363 ,  1.3062 ,  0.83845 , 98.310 ,  10.318 ,  320.21 ,  10.217"
        rArray(8) = "-13.00  , 0.17792 , 1336.6 ,  8.9568 ,  182.75 ,  390.85 ,  0.93564 , 1.7355 ,  1.3085 ,  0.84237 , 97.854 ,  10.402 ,  315.93 ,  10.253"
        rArray(9) = "-12.00  , 0.18524 , 1333.4 ,  9.3074 ,  184.07 ,  391.46 ,  0.94066 , 1.7348 ,  1.3108 ,  0.84632 , 97.398 ,  10.486 ,  311.73 ,  10.289"
        rArray(10) = "-11.00  , 0.19280 , 1330.3 ,  9.6688 ,  185.38 ,  392.06 ,  0.94566 , 1.7341 ,  1.3132 ,  0.85031 , 96.944 ,  10.571 ,  307.61 ,  10.325"
        rArray(11) = "-10.00  , 0.20060 , 1327.1 ,  10.041 ,  186.70 ,  392.66 ,  0.95065 , 1.7334 ,  1.3156 ,  0.85435 , 96.491 ,  10.655 ,  303.55 ,  10.362"
        rArray(12) = "-9.000  , 0.20864 , 1323.9 ,  10.425 ,  188.02 ,  393.27 ,  0.95563 , 1.7327 ,  1.3180 ,  0.85843 , 96.039 ,  10.740 ,  299.56 ,  10.398"
        rArray(13) = "-8.000  , 0.21693 , 1320.8 ,  10.820 ,  189.34 ,  393.87 ,  0.96060 , 1.7320 ,  1.3204 ,  0.86255 , 95.588 ,  10.825 ,  295.65 ,  10.434"
        rArray(14) = "-7.000  , 0.22548 , 1317.6 ,  11.227 ,  190.66 ,  394.47 ,  0.96556 , 1.7313 ,  1.3229 ,  0.86672 , 95.138 ,  10.911 ,  291.79 ,  10.471"
        rArray(15) = "-6.000  , 0.23428 , 1314.3 ,  11.646 ,  191.99 ,  395.06 ,  0.97051 , 1.7307 ,  1.3254 ,  0.87094 , 94.689 ,  10.996 ,  288.00 ,  10.507"
        rArray(16) = "-5.000  , 0.24334 , 1311.1 ,  12.077 ,  193.32 ,  395.66 ,  0.97544 , 1.7300 ,  1.3279 ,  0.87520 , 94.241 ,  11.082 ,  284.28 ,  10.543"
        rArray(17) = "-4.000  , 0.25268 , 1307.9 ,  12.521 ,  194.65 ,  396.25 ,  0.98037 , 1.7294 ,  1.3304 ,  0.87950 , 93.794 ,  11.168 ,  280.61 ,  10.580"
        rArray(18) = "-3.000  , 0.26228 , 1304.6 ,  12.978 ,  195.98 ,  396.84 ,  0.98529 , 1.7288 ,  1.3330 ,  0.88386 , 93.347 ,  11.254 ,  277.01 ,  10.616"
        rArray(19) = "-2.000  , 0.27217 , 1301.4 ,  13.448 ,  197.32 ,  397.43 ,  0.99021 , 1.7282 ,  1.3357 ,  0.88827 , 92.902 ,  11.340 ,  273.46 ,  10.653"
        rArray(20) = "-1.000  , 0.28234 , 1298.1 ,  13.931 ,  198.66 ,  398.02 ,  0.99511 , 1.7276 ,  1.3383 ,  0.89272 , 92.457 ,  11.427 ,  269.96 ,  10.689"
        rArray(21) = "0.0000  , 0.29280 , 1294.8 ,  14.428 ,  200.00 ,  398.60 ,  1.0000  , 1.7271 ,  1.3410 ,  0.89723 , 92.013 ,  11.514 ,  266.53 ,  10.726"
        rArray(22) = "1.0000  , 0.30356 , 1291.5 ,  14.939 ,  201.34 ,  399.19 ,  1.0049  , 1.7265 ,  1.3438 ,  0.90179 , 91.570 ,  11.601 ,  263.14 ,  10.763"
        rArray(23) = "2.0000  , 0.31462 , 1288.1 ,  15.465 ,  202.69 ,  399.77 ,  1.0098  , 1.7260 ,  1.3466 ,  0.90641 , 91.128 ,  11.689 ,  259.81 ,  10.800"
        rArray(24) = "3.0000  , 0.32598 , 1284.8 ,  16.005 ,  204.04 ,  400.34 ,  1.0146  , 1.7255 ,  1.3494 ,  0.91108 , 90.687 ,  11.777 ,  256.53 ,  10.837"
        rArray(25) = "4.0000  , 0.33766 , 1281.4 ,  16.560 ,  205.40 ,  400.92 ,  1.0195  , 1.7250 ,  1.3523 ,  0.91581 , 90.246 ,  11.865 ,  253.29 ,  10.874"
        rArray(26) = "5.0000  , 0.34966 , 1278.1 ,  17.131 ,  206.75 ,  401.49 ,  1.0243  , 1.7245 ,  1.3552 ,  0.92059 , 89.806 ,  11.954 ,  250.11 ,  10.911"
        rArray(27) = "6.0000  , 0.36198 , 1274.7 ,  17.717 ,  208.11 ,  402.06 ,  1.0292  , 1.7240 ,  1.3581 ,  0.92544 , 89.367 ,  12.043 ,  246.97 ,  10.948"
        rArray(28) = "7.0000  , 0.37463 , 1271.3 ,  18.319 ,  209.47 ,  402.63 ,  1.0340  , 1.7235 ,  1.3611 ,  0.93035 , 88.929 ,  12.132 ,  243.88 ,  10.986"
        rArray(29) = "8.0000  , 0.38761 , 1267.9 ,  18.938 ,  210.84 ,  403.20 ,  1.0388  , 1.7230 ,  1.3641 ,  0.93532 , 88.491 ,  12.221 ,  240.83 ,  11.023"
        rArray(30) = "9.0000  , 0.40094 , 1264.4 ,  19.573 ,  212.21 ,  403.76 ,  1.0437  , 1.7226 ,  1.3672 ,  0.94036 , 88.054 ,  12.312 ,  237.83 ,  11.061"
        rArray(31) = "10.000  , 0.41461 , 1261.0 ,  20.226 ,  213.58 ,  404.32 ,  1.0485  , 1.7221 ,  1.3704 ,  0.94546 , 87.618 ,  12.402 ,  234.87 ,  11.099"
        rArray(32) = "11.000  , 0.42863 , 1257.5 ,  20.896 ,  214.95 ,  404.88 ,  1.0533  , 1.7217 ,  1.3736 ,  0.95063 , 87.182 ,  12.493 ,  231.95 ,  11.137"
        rArray(33) = "12.000  , 0.44301 , 1254.0 ,  21.584 ,  216.33 ,  405.43 ,  1.0581  , 1.7212 ,  1.3768 ,  0.95588 , 86.747 ,  12.584 ,  229.07 ,  11.175"
        rArray(34) = "13.000  , 0.45776 , 1250.5 ,  22.290 ,  217.71 ,  405.98 ,  1.0629  , 1.7208 ,  1.3801 ,  0.96119 , 86.312 ,  12.676 ,  226.22 ,  11.214"
        rArray(35) = "14.000  , 0.47288 , 1246.9 ,  23.015 ,  219.09 ,  406.53 ,  1.0677  , 1.7204 ,  1.3835 ,  0.96659 , 85.878 ,  12.769 ,  223.42 ,  11.252"
        rArray(36) = "15.000  , 0.48837 , 1243.4 ,  23.758 ,  220.48 ,  407.07 ,  1.0724  , 1.7200 ,  1.3869 ,  0.97206 , 85.444 ,  12.862 ,  220.66 ,  11.291"
        rArray(37) = "16.000  , 0.50425 , 1239.8 ,  24.522 ,  221.87 ,  407.61 ,  1.0772  , 1.7196 ,  1.3903 ,  0.97761 , 85.011 ,  12.955 ,  217.93 ,  11.330"
        rArray(38) = "17.000  , 0.52052 , 1236.2 ,  25.305 ,  223.26 ,  408.15 ,  1.0820  , 1.7192 ,  1.3939 ,  0.98324 , 84.579 ,  13.049 ,  215.24 ,  11.369"
        rArray(39) = "18.000  , 0.53718 , 1232.6 ,  26.109 ,  224.66 ,  408.69 ,  1.0867  , 1.7188 ,  1.3975 ,  0.98896 , 84.147 ,  13.144 ,  212.58 ,  11.409"
        rArray(40) = "19.000  , 0.55424 , 1229.0 ,  26.934 ,  226.06 ,  409.22 ,  1.0915  , 1.7184 ,  1.4011 ,  0.99476 , 83.715 ,  13.239 ,  209.96 ,  11.448"
        rArray(41) = "20.000  , 0.57171 , 1225.3 ,  27.780 ,  227.47 ,  409.75 ,  1.0962  , 1.7180 ,  1.4049 ,  1.0007  , 83.284 ,  13.335 ,  207.37 ,  11.488"
        rArray(42) = "21.000  , 0.58959 , 1221.7 ,  28.648 ,  228.88 ,  410.27 ,  1.1010  , 1.7177 ,  1.4087 ,  1.0067  , 82.854 ,  13.431 ,  204.81 ,  11.529"
        rArray(43) = "22.000  , 0.60789 , 1218.0 ,  29.539 ,  230.29 ,  410.79 ,  1.1057  , 1.7173 ,  1.4125 ,  1.0127  , 82.423 ,  13.528 ,  202.28 ,  11.569"
        rArray(44) = "23.000  , 0.62662 , 1214.2 ,  30.452 ,  231.70 ,  411.31 ,  1.1105  , 1.7169 ,  1.4165 ,  1.0189  , 81.993 ,  13.626 ,  199.79 ,  11.610"
        rArray(45) = "24.000  , 0.64578 , 1210.5 ,  31.389 ,  233.12 ,  411.82 ,  1.1152  , 1.7166 ,  1.4205 ,  1.0252  , 81.564 ,  13.725 ,  197.32 ,  11.651"
        rArray(46) = "25.000  , 0.66538 , 1206.7 ,  32.350 ,  234.55 ,  412.33 ,  1.1199  , 1.7162 ,  1.4246 ,  1.0316  , 81.134 ,  13.825 ,  194.89 ,  11.693"
        rArray(47) = "26.000  , 0.68543 , 1202.9 ,  33.335 ,  235.97 ,  412.84 ,  1.1246  , 1.7159 ,  1.4288 ,  1.0382  , 80.705 ,  13.925 ,  192.48 ,  11.735"
        rArray(48) = "27.000  , 0.70592 , 1199.1 ,  34.346 ,  237.40 ,  413.34 ,  1.1294  , 1.7155 ,  1.4331 ,  1.0448  , 80.277 ,  14.026 ,  190.10 ,  11.777"
        rArray(49) = "28.000  , 0.72688 , 1195.2 ,  35.382 ,  238.84 ,  413.84 ,  1.1341  , 1.7152 ,  1.4375 ,  1.0516  , 79.848 ,  14.129 ,  187.75 ,  11.820"
        rArray(50) = "29.000  , 0.74830 , 1191.4 ,  36.445 ,  240.28 ,  414.33 ,  1.1388  , 1.7148 ,  1.4419 ,  1.0585  , 79.420 ,  14.232 ,  185.42 ,  11.863"
        rArray(51) = "30.000  , 0.77020 , 1187.5 ,  37.535 ,  241.72 ,  414.82 ,  1.1435  , 1.7145 ,  1.4465 ,  1.0655  , 78.992 ,  14.336 ,  183.13 ,  11.907"
        rArray(52) = "31.000  , 0.79257 , 1183.5 ,  38.653 ,  243.17 ,  415.30 ,  1.1482  , 1.7142 ,  1.4511 ,  1.0726  , 78.564 ,  14.441 ,  180.85 ,  11.951"
        rArray(53) = "32.000  , 0.81543 , 1179.6 ,  39.799 ,  244.62 ,  415.78 ,  1.1529  , 1.7138 ,  1.4559 ,  1.0800  , 78.136 ,  14.548 ,  178.61 ,  11.995"
        rArray(54) = "33.000  , 0.83878 , 1175.6 ,  40.974 ,  246.08 ,  416.26 ,  1.1576  , 1.7135 ,  1.4608 ,  1.0874  , 77.709 ,  14.655 ,  176.38 ,  12.040"
        rArray(55) = "34.000  , 0.86263 , 1171.6 ,  42.180 ,  247.54 ,  416.72 ,  1.1623  , 1.7131 ,  1.4658 ,  1.0950  , 77.281 ,  14.764 ,  174.18 ,  12.086"
        rArray(56) = "35.000  , 0.88698 , 1167.5 ,  43.416 ,  249.01 ,  417.19 ,  1.1670  , 1.7128 ,  1.4709 ,  1.1028  , 76.853 ,  14.874 ,  172.00 ,  12.132"
        rArray(57) = "36.000  , 0.91185 , 1163.4 ,  44.683 ,  250.48 ,  417.65 ,  1.1717  , 1.7124 ,  1.4761 ,  1.1108  , 76.426 ,  14.986 ,  169.85 ,  12.179"
        rArray(58) = "37.000  , 0.93724 , 1159.3 ,  45.983 ,  251.95 ,  418.10 ,  1.1764  , 1.7121 ,  1.4815 ,  1.1189  , 75.998 ,  15.098 ,  167.72 ,  12.227"
        rArray(59) = "38.000  , 0.96315 , 1155.1 ,  47.316 ,  253.43 ,  418.55 ,  1.1811  , 1.7118 ,  1.4870 ,  1.1272  , 75.571 ,  15.213 ,  165.61 ,  12.275"
        rArray(60) = "39.000  , 0.98960 , 1151.0 ,  48.683 ,  254.92 ,  418.99 ,  1.1858  , 1.7114 ,  1.4926 ,  1.1358  , 75.143 ,  15.329 ,  163.52 ,  12.323"
        rArray(61) = "40.000  , 1.0166  , 1146.7 ,  50.085 ,  256.41 ,  419.43 ,  1.1905  , 1.7111 ,  1.4984 ,  1.1445  , 74.716 ,  15.446 ,  161.45 ,  12.373"
        rArray(62) = "41.000  , 1.0441  , 1142.5 ,  51.523 ,  257.91 ,  419.86 ,  1.1952  , 1.7107 ,  1.5044 ,  1.1535  , 74.288 ,  15.566 ,  159.40 ,  12.423"
        rArray(63) = "42.000  , 1.0722  , 1138.2 ,  52.998 ,  259.41 ,  420.28 ,  1.1999  , 1.7103 ,  1.5105 ,  1.1626  , 73.860 ,  15.687 ,  157.37 ,  12.474"
        rArray(64) = "43.000  , 1.1009  , 1133.8 ,  54.512 ,  260.91 ,  420.70 ,  1.2046  , 1.7100 ,  1.5167 ,  1.1721  , 73.432 ,  15.810 ,  155.36 ,  12.526"
        rArray(65) = "44.000  , 1.1301  , 1129.5 ,  56.064 ,  262.43 ,  421.11 ,  1.2092  , 1.7096 ,  1.5232 ,  1.1818  , 73.003 ,  15.935 ,  153.37 ,  12.579"
        rArray(66) = "45.000  , 1.1599  , 1125.1 ,  57.657 ,  263.94 ,  421.52 ,  1.2139  , 1.7092 ,  1.5298 ,  1.1917  , 72.575 ,  16.062 ,  151.39 ,  12.633"
        rArray(67) = "46.000  , 1.1903  , 1120.6 ,  59.292 ,  265.47 ,  421.92 ,  1.2186  , 1.7089 ,  1.5367 ,  1.2019  , 72.146 ,  16.191 ,  149.43 ,  12.687"
        rArray(68) = "47.000  , 1.2213  , 1116.1 ,  60.969 ,  267.00 ,  422.31 ,  1.2233  , 1.7085 ,  1.5437 ,  1.2125  , 71.717 ,  16.323 ,  147.49 ,  12.743"
        rArray(69) = "48.000  , 1.2529  , 1111.5 ,  62.690 ,  268.53 ,  422.69 ,  1.2280  , 1.7081 ,  1.5509 ,  1.2233  , 71.287 ,  16.458 ,  145.57 ,  12.800"
        rArray(70) = "49.000  , 1.2851  , 1106.9 ,  64.458 ,  270.07 ,  423.07 ,  1.2327  , 1.7077 ,  1.5584 ,  1.2345  , 70.857 ,  16.595 ,  143.66 ,  12.858"
        rArray(71) = "50.000  , 1.3179  , 1102.3 ,  66.272 ,  271.62 ,  423.44 ,  1.2375  , 1.7072 ,  1.5661 ,  1.2461  , 70.427 ,  16.734 ,  141.77 ,  12.917"
        rArray(72) = "51.000  , 1.3513  , 1097.6 ,  68.134 ,  273.18 ,  423.80 ,  1.2422  , 1.7068 ,  1.5741 ,  1.2580  , 69.996 ,  16.877 ,  139.90 ,  12.977"
        rArray(73) = "52.000  , 1.3854  , 1092.9 ,  70.047 ,  274.74 ,  424.15 ,  1.2469  , 1.7064 ,  1.5824 ,  1.2703  , 69.565 ,  17.023 ,  138.03 ,  13.039"
        rArray(74) = "53.000  , 1.4201  , 1088.1 ,  72.012 ,  276.31 ,  424.49 ,  1.2516  , 1.7059 ,  1.5909 ,  1.2830  , 69.133 ,  17.172 ,  136.19 ,  13.102"
        rArray(75) = "54.000  , 1.4555  , 1083.2 ,  74.030 ,  277.89 ,  424.83 ,  1.2563  , 1.7055 ,  1.5997 ,  1.2962  , 68.700 ,  17.324 ,  134.35 ,  13.166"
        rArray(76) = "55.000  , 1.4915  , 1078.3 ,  76.104 ,  279.47 ,  425.15 ,  1.2611  , 1.7050 ,  1.6089 ,  1.3099  , 68.267 ,  17.481 ,  132.53 ,  13.232"
        rArray(77) = "56.000  , 1.5282  , 1073.4 ,  78.235 ,  281.06 ,  425.47 ,  1.2658  , 1.7045 ,  1.6184 ,  1.3241  , 67.834 ,  17.641 ,  130.72 ,  13.300"
        rArray(78) = "57.000  , 1.5656  , 1068.3 ,  80.426 ,  282.66 ,  425.77 ,  1.2705  , 1.7040 ,  1.6282 ,  1.3389  , 67.399 ,  17.805 ,  128.93 ,  13.369"
        rArray(79) = "58.000  , 1.6036  , 1063.2 ,  82.679 ,  284.27 ,  426.07 ,  1.2753  , 1.7035 ,  1.6384 ,  1.3542  , 66.964 ,  17.974 ,  127.15 ,  13.440"
        rArray(80) = "59.000  , 1.6423  , 1058.1 ,  84.996 ,  285.88 ,  426.36 ,  1.2801  , 1.7030 ,  1.6491 ,  1.3702  , 66.528 ,  18.147 ,  125.38 ,  13.513"
        rArray(81) = "60.000  , 1.6818  , 1052.9 ,  87.379 ,  287.50 ,  426.63 ,  1.2848  , 1.7024 ,  1.6602 ,  1.3868  , 66.091 ,  18.326 ,  123.61 ,  13.587"
        rArray(82) = "61.000  , 1.7219  , 1047.6 ,  89.832 ,  289.14 ,  426.89 ,  1.2896  , 1.7019 ,  1.6717 ,  1.4042  , 65.654 ,  18.510 ,  121.87 ,  13.664"
        rArray(83) = "62.000  , 1.7628  , 1042.2 ,  92.358 ,  290.78 ,  427.14 ,  1.2944  , 1.7013 ,  1.6838 ,  1.4223  , 65.215 ,  18.699 ,  120.13 ,  13.744"
        rArray(84) = "63.000  , 1.8044  , 1036.8 ,  94.958 ,  292.43 ,  427.38 ,  1.2992  , 1.7006 ,  1.6964 ,  1.4413  , 64.776 ,  18.894 ,  118.39 ,  13.825"
        rArray(85) = "64.000  , 1.8467  , 1031.2 ,  97.637 ,  294.09 ,  427.61 ,  1.3040  , 1.7000 ,  1.7095 ,  1.4613  , 64.336 ,  19.096 ,  116.67 ,  13.909"
        rArray(86) = "65.000  , 1.8898  , 1025.6 ,  100.40 ,  295.76 ,  427.82 ,  1.3088  , 1.6993 ,  1.7234 ,  1.4822  , 63.894 ,  19.305 ,  114.96 ,  13.996"
        rArray(87) = "66.000  , 1.9337  , 1020.0 ,  103.24 ,  297.44 ,  428.02 ,  1.3137  , 1.6987 ,  1.7379 ,  1.5042  , 63.452 ,  19.521 ,  113.26 ,  14.085"
        rArray(88) = "67.000  , 1.9783  , 1014.2 ,  106.18 ,  299.14 ,  428.20 ,  1.3185  , 1.6979 ,  1.7531 ,  1.5273  , 63.009 ,  19.745 ,  111.56 ,  14.178"
        rArray(89) = "68.000  , 2.0237  , 1008.3 ,  109.21 ,  300.84 ,  428.36 ,  1.3234  , 1.6972 ,  1.7691 ,  1.5518  , 62.564 ,  19.978 ,  109.87 ,  14.274"
        rArray(90) = "69.000  , 2.0698  , 1002.3 ,  112.34 ,  302.55 ,  428.52 ,  1.3283  , 1.6964 ,  1.7860 ,  1.5777  , 62.118 ,  20.219 ,  108.18 ,  14.373"
        rArray(91) = "70.000  , 2.1168  , 996.25 ,  115.57 ,  304.28 ,  428.65 ,  1.3332  , 1.6956 ,  1.8039 ,  1.6051  , 61.672 ,  20.471 ,  106.51 ,  14.475"
        rArray(92) = "71.000  , 2.1646  , 990.06 ,  118.91 ,  306.02 ,  428.77 ,  1.3381  , 1.6948 ,  1.8228 ,  1.6342  , 61.224 ,  20.733 ,  104.83 ,  14.582"
        rArray(93) = "72.000  , 2.2132  , 983.76 ,  122.37 ,  307.78 ,  428.86 ,  1.3430  , 1.6939 ,  1.8429 ,  1.6651  , 60.775 ,  21.006 ,  103.16 ,  14.693"
        rArray(94) = "73.000  , 2.2627  , 977.33 ,  125.95 ,  309.55 ,  428.94 ,  1.3480  , 1.6929 ,  1.8643 ,  1.6982  , 60.324 ,  21.291 ,  101.50 ,  14.808"
        rArray(95) = "74.000  , 2.3130  , 970.78 ,  129.65 ,  311.33 ,  429.00 ,  1.3530  , 1.6920 ,  1.8871 ,  1.7335  , 59.873 ,  21.590 ,  99.831 ,  14.928"
        rArray(96) = "75.000  , 2.3641  , 964.09 ,  133.49 ,  313.13 ,  429.03 ,  1.3580  , 1.6909 ,  1.9115 ,  1.7714  , 59.421 ,  21.903 ,  98.169 ,  15.053"
        rArray(97) = "76.000  , 2.4161  , 957.25 ,  137.48 ,  314.94 ,  429.04 ,  1.3631  , 1.6899 ,  1.9376 ,  1.8122  , 58.967 ,  22.232 ,  96.508 ,  15.184"
        rArray(98) = "77.000  , 2.4690  , 950.26 ,  141.62 ,  316.78 ,  429.03 ,  1.3682  , 1.6887 ,  1.9657 ,  1.8562  , 58.513 ,  22.578 ,  94.846 ,  15.321"
        rArray(99) = "78.000  , 2.5228  , 943.10 ,  145.93 ,  318.63 ,  428.98 ,  1.3733  , 1.6876 ,  1.9961 ,  1.9039  , 58.058 ,  22.943 ,  93.182 ,  15.464"
        rArray(100) = "79.000  , 2.5776  , 935.77 ,  150.41 ,  320.50 ,  428.91 ,  1.3784  , 1.6863 ,  2.0290 ,  1.9557  , 57.602 ,  23.328 ,  91.516 ,  15.615"
        rArray(101) = "80.000  , 2.6332  , 928.24 ,  155.08 ,  322.39 ,  428.81 ,  1.3836  , 1.6850 ,  2.0648 ,  2.0122  , 57.147 ,  23.735 ,  89.846 ,  15.773"
        rArray(102) = "81.000  , 2.6898  , 920.51 ,  159.95 ,  324.30 ,  428.68 ,  1.3889  , 1.6836 ,  2.1040 ,  2.0743  , 56.691 ,  24.167 ,  88.170 ,  15.940"
        rArray(103) = "82.000  , 2.7473  , 912.56 ,  165.05 ,  326.24 ,  428.51 ,  1.3942  , 1.6821 ,  2.1470 ,  2.1426  , 56.235 ,  24.627 ,  86.487 ,  16.116"
        rArray(104) = "83.000  , 2.8058  , 904.37 ,  170.38 ,  328.21 ,  428.30 ,  1.3995  , 1.6806 ,  2.1945 ,  2.2182  , 55.781 ,  25.117 ,  84.794 ,  16.302"
        rArray(105) = "84.000  , 2.8653  , 895.91 ,  175.97 ,  330.20 ,  428.05 ,  1.4049  , 1.6789 ,  2.2473 ,  2.3026  , 55.329 ,  25.642 ,  83.090 ,  16.500"
        rArray(106) = "85.000  , 2.9258  , 887.16 ,  181.85 ,  332.22 ,  427.76 ,  1.4104  , 1.6771 ,  2.3064 ,  2.3971  , 54.880 ,  26.205 ,  81.372 ,  16.711"
        rArray(107) = "86.000  , 2.9874  , 878.10 ,  188.05 ,  334.28 ,  427.42 ,  1.4159  , 1.6752 ,  2.3730 ,  2.5040  , 54.435 ,  26.811 ,  79.637 ,  16.936"
        rArray(108) = "87.000  , 3.0499  , 868.68 ,  194.59 ,  336.38 ,  427.02 ,  1.4215  , 1.6732 ,  2.4488 ,  2.6257  , 53.997 ,  27.467 ,  77.882 ,  17.178"
        rArray(109) = "88.000  , 3.1136  , 858.86 ,  201.52 ,  338.51 ,  426.55 ,  1.4273  , 1.6710 ,  2.5358 ,  2.7658  , 53.568 ,  28.180 ,  76.102 ,  17.437"
        rArray(110) = "89.000  , 3.1783  , 848.60 ,  208.89 ,  340.69 ,  426.02 ,  1.4331  , 1.6687 ,  2.6369 ,  2.9287  , 53.153 ,  28.960 ,  74.293 ,  17.718"
        rArray(111) = "90.000  , 3.2442  , 837.83 ,  216.76 ,  342.93 ,  425.42 ,  1.4390  , 1.6662 ,  2.7559 ,  3.1207  , 52.755 ,  29.819 ,  72.450 ,  18.023"

        ' RefrigNam is set before any range check, so it is filled in even when an error exit
        ' follows.
        ARI.RefrigNam = "R134a"

        Dim RowTemp, ViscGas, ViscLiq As Single
        ' Pressione is a String, so numbers assigned to it become text, and that text is what
        ' VirgP receives.
        Dim Pressione As String
        'gj.1.1
        If ARI.HeatOrCool = 2 Then
            'Caso FreonCap
            If ARI.TE < -20 Or CInt(ARI.TE) + 5 > 90 Or CInt(ARI.TU) < -20 Or CInt(ARI.TU) > 90 Then
                ' Any failure of the range test leaves through this reset, which zeroes the
                ' physical outputs and PressFreon, sets PreMax and TempMax to ">>" and CatPed to
                ' "??", and records the reason in ErCode and ErMesg. TE is tested unrounded
                ' against -20, so TE = -20.3 is rejected even though CInt would give the -20 row.
                ARI.ErCode = "048"
                ARI.ErMesg = "REFRIGERANT DATA NOT FOUND"
                ARI.GasViscoPoise = 0
                ARI.ViscoPoise = 0
                ARI.GasDensity = 0
                ARI.LiqDensity = 0
                ARI.LiqConduct = 0
                ARI.CpRefGas = 0
                ARI.LiqHeatCapac = 0
                ARI.mH2oPerGrado = 0
                PressFreon = 0
                ARI.EvapoDeltEnt = 0
                ARI.FreonDJ = 0
                ARI.GasOutFract = 0
                ARI.EnvelopDrop = 0
                ARI.PreMax = ">>"
                ARI.TempMax = ">>"
                ARI.CatPed = "??"
                publicPrezzi.ExtraPED = 0
                Exit Sub
            End If
            ' CInt rounds to the nearest whole degree, with halves going to even: TE = 2.5
            ' uses the 2 row and 3.5 the 4 row. TE < -20, and TE + 5 or TU off rows -20 to 90,
            ' are rejected above, so TE + 1, TE + 5 and TU all land on table rows.
            FreonDataMaa = rArray(CInt(ARI.TE) + 21)
            ' The TE + 1 row supplies only a pressure, which is used for the one-degree pressure
            ' step.
            FreonDataUp = rArray(CInt(ARI.TE) + 22)
            ' The TE + 5 row sets the design pressure and the starting row of the TempMax search.
            FreonDataUM = rArray(CInt(ARI.TE) + 5 + 21)
            ' The TU row supplies only the liquid enthalpy EntLiqU that FreonDJ needs.
            FreonDataUMa = rArray(CInt(ARI.TU) + 21)

            TempEMin = ARI.TE
            TempUMax = ARI.TU
            ' Each Mid takes six characters (seven for gas density), so a seven-character value is
            ' cut short: the -20 row's pressure 0.13273 is read as 0.1327. Val parses with a
            ' period as the decimal point regardless of locale.
            ViscGas = Val(Mid(FreonDataMaa, 131, 6)) ' Viscosità gas poise
            ViscLiq = Val(Mid(FreonDataMaa, 121, 6)) ' Viscosità liq poise
            DensGas = Val(Mid(FreonDataMaa, 31, 7)) ' Gas Density kg/m3
            DensLiq = Val(Mid(FreonDataMaa, 21, 6)) ' Liq Density kg/m3
            CondLiq = Val(Mid(FreonDataMaa, 101, 6)) ' Conduc. W/mgrd
            CpGas = Val(Mid(FreonDataMaa, 91, 6))
            CpLiq = Val(Mid(FreonDataMaa, 81, 6))
            EntLiq = Val(Mid(FreonDataMaa, 41, 6))
            EntGas = Val(Mid(FreonDataMaa, 51, 6))
            EntLiqU = Val(Mid(FreonDataUMa, 41, 6))
            PressSat = Val(Mid(FreonDataMaa, 11, 6))
            ' PressSatUp comes from the TE + 1 row, so mH2oPerGrado is the pressure rise over one
            ' degree. At TE = 0 the reads are 0.2928 and 0.3035, giving 0.0107 * 101.972 = 1.091.
            PressSatUp = Val(Mid(FreonDataUp, 11, 6))
            ' Viscosities are stored divided by 100000 and densities by 1000; at TE = 0 the liquid
            ' density 1294.8 becomes 1.2948.
            ARI.GasViscoPoise = ViscGas / 100000
            ARI.ViscoPoise = ViscLiq / 100000
            ARI.GasDensity = DensGas / 1000
            ARI.LiqDensity = DensLiq / 1000
            ' Cp values here, and the enthalpy differences below, are divided by 4.1868 to give
            ' the kcal figures that the trailing comments name.
            ARI.LiqHeatCapac = CpLiq / 4.1868 ' Cp liquido kcal
            ARI.CpRefGas = CpGas / 4.1868 ' Cp gas kcal
            ARI.LiqConduct = CondLiq / 1000 * 0.86 ' Q9
            ' mmH2o da saturaz temp erogaz 
            ARI.mH2oPerGrado = (PressSatUp - PressSat) * 101.972 / 1
            ' calore latente a saturazione
            ARI.EvapoDeltEnt = (EntGas - EntLiq) / 4.1868
            ' FreonDJ is the gas enthalpy at TE minus the liquid enthalpy at TU. With TE = 0 and
            ' TU = 30, EvapoDeltEnt = (398.60 - 200.00) / 4.1868 = 47.43 and FreonDJ = (398.60 -
            ' 241.72) / 4.1868 = 37.47.
            ARI.FreonDJ = (EntGas - EntLiqU) / 4.1868
            ARI.GasOutFract = 1
            ARI.EnvelopDrop = 0
            ' Continuing that example, GasInFract = 1 - 37.47 / 47.43 = 0.21. In every table row
            ' the gas enthalpy exceeds the liquid enthalpy, so the divisor is never zero.
            ARI.GasInFract = ARI.GasOutFract - ARI.FreonDJ / ARI.EvapoDeltEnt ' titolo di vapore
            ' Math.Abs makes this a band on both sides, so a TU 3 degrees above or 3 degrees below
            ' FluidSaturTemp both enter. Inside the band, FreonDJ, GasInFract and GasOutFract are
            ' replaced by values based on DecP of Dati.Ricircolo, overriding the enthalpy-based
            ' ones just computed.
            If Math.Abs(ARI.TU - ARI.FluidSaturTemp) < 5 Then
                'isoterma Tu < temp saturaz meno 5
                TempUMax = ARI.TU
                'qui entra se tipo freon dry-ECO
                ARI.FreonDJ = ARI.EvapoDeltEnt / DecP(ARI.Dati.Ricircolo)
                ARI.GasInFract = 0
                ARI.GasOutFract = 1 / DecP(ARI.Dati.Ricircolo)
            End If
            ' EnvelopDrop was just set to 0, so InletSaturTemp comes out equal to FluidSaturTemp
            ' whatever GasInFract is.
            ARI.InletSaturTemp = ARI.FluidSaturTemp - ARI.EnvelopDrop * (1 - ARI.GasInFract) ' temp saturaz ingr compress
            ' PressFreon is the TE row pressure times 10; for example, 0.2928 at TE = 0 gives
            ' 2.928.
            PressFreon = PressSat * 10
            ' The design pressure uses the TE + 5 row: its pressure times 10, minus 1, times 1.15.
            ' For TE = 40 the 45 row reads 1.1599, so (11.599 - 1) * 1.15 = 12.189, and this
            ' Single becomes text in Pressione before VirgP formats it.
            Pressione = (Val(Mid(FreonDataUM, 11, 6)) * 10 - 1) * 1.15
            ARI.PreMax = VirgP(Pressione)
            ' PsPrj is parsed back from PreMax, so it and the tests below use the value as VirgP
            ' formatted it, not the raw product.
            PsPrj = Val(ARI.PreMax)
            ' On the raw product, the 84 row gives 31.80 and the 85 row gives 32.50, so any TE
            ' whose TE + 5 row is 85 or higher ends here.
            If PsPrj > 32 Then 'gj.4.2
                ' This is the same reset as the range failure, with code 084 so that a pressure
                ' overflow can be told apart from a temperature out of range.
                ARI.ErCode = "084"
                ARI.ErMesg = "REFRIGERANT DATA NOT FOUND - Ps max"
                ARI.GasViscoPoise = 0
                ARI.ViscoPoise = 0
                ARI.GasDensity = 0
                ARI.LiqDensity = 0
                ARI.LiqConduct = 0
                ARI.CpRefGas = 0
                ARI.LiqHeatCapac = 0
                ARI.mH2oPerGrado = 0
                PressFreon = 0
                ARI.EvapoDeltEnt = 0
                ARI.FreonDJ = 0
                ARI.GasOutFract = 0
                ARI.EnvelopDrop = 0
                ARI.PreMax = ">>"
                ARI.TempMax = ">>"
                ARI.CatPed = "??"
                publicPrezzi.ExtraPED = 0
                Exit Sub
            End If
            ' The TempMax search starts from the TE + 5 row's own temperature, read from column 1,
            ' which equals CInt(TE) + 5.
            RowTemp = Val(Mid(FreonDataUM, 1, 6))
            ' A design pressure under 10 is raised to 10 with TempMax 42, which is what the search
            ' would give for 10: the 42 row yields 10.722 - 1 = 9.722 and the 43 row yields
            ' 10.009.
            If Val(ARI.PreMax) < 10 Then
                ARI.PreMax = "10"
                ARI.TempMax = "42"  'gj.4.2
                PsPrj = 10
                TsPrj = 42
            Else
                ' This steps up one degree at a time from the start row, converting each row's
                ' pressure like the design pressure but without the 1.15. The loop ends when a
                ' row reaches PreMax or when it steps past the 90 row; rows past 90 are
                ' Nothing.
                Do
                    RowTemp = RowTemp + 1
                    FreonDataPs = rArray(RowTemp + 21)
                    PresLoop = Val(Mid(FreonDataPs, 11, 6)) * 10 - 1
                    If PresLoop >= Val(ARI.PreMax) Or RowTemp > 90 Then Exit Do
                Loop
                ' Stepping back one row keeps the last row that stayed below PreMax. Table
                ' pressures rise row by row, so this is the highest such row, or 90 when none
                ' reaches PreMax. With TE = 40 and PreMax reading 12.19, rows 46 to 50 give 10.903
                ' up to 12.179 and row 51 gives 12.513, so TempMax is 50.
                RowTemp = RowTemp - 1
                Pressione = RowTemp
                ARI.TempMax = VirgP(Pressione)
                TsPrj = RowTemp
            End If
        Else
            'Caso FreonCda
            If ARI.TU > 90 Or CInt(ARI.TE) < -19 Then
                ' maggiore estremo superiore
                ARI.ErCode = "048"
                ' Same reset and the same code 048 as the range failure in the first branch.
                ARI.ErMesg = "REFRIGERANT DATA NOT FOUND"
                ARI.GasViscoPoise = 0
                ARI.ViscoPoise = 0
                ARI.GasDensity = 0
                ARI.LiqDensity = 0
                ARI.LiqConduct = 0
                ARI.CpRefGas = 0
                ARI.LiqHeatCapac = 0
                ARI.mH2oPerGrado = 0
                PressFreon = 0
                ARI.EvapoDeltEnt = 0
                ARI.FreonDJ = 0
                ARI.GasOutFract = 0
                ARI.EnvelopDrop = 0
                ARI.PreMax = ">>"
                ARI.TempMax = ">>"
                ARI.CatPed = "??"
                publicPrezzi.ExtraPED = 0
                Exit Sub
            End If
            ' TU above 90 and TE below -19 are rejected above, since this branch reads rows TE
            ' and TE - 1. TU enters only through the superheat term below.
            FreonDataMaa = rArray(CInt(ARI.TE) + 21)
            ' Here the neighbouring row is TE - 1, so mH2oPerGrado is the rise from the row below
            ' TE. At TE = 40 the reads are 1.0166 and 0.9896, giving 0.027 * 101.972 = 2.753.
            FreonDataUp = rArray(CInt(ARI.TE) - 1 + 21)
            TempEMin = ARI.TE
            ViscGas = Val(Mid(FreonDataMaa, 131, 6)) ' Viscosità gas poise
            ViscLiq = Val(Mid(FreonDataMaa, 121, 6)) ' Viscosità liq poise
            DensGas = Val(Mid(FreonDataMaa, 31, 7)) ' Gas Density kg/m3
            DensLiq = Val(Mid(FreonDataMaa, 21, 6)) ' Liq Density kg/m3
            CondLiq = Val(Mid(FreonDataMaa, 101, 6)) ' Conduc. W/mgrd
            CpGas = Val(Mid(FreonDataMaa, 91, 6))
            CpLiq = Val(Mid(FreonDataMaa, 81, 6))
            EntLiq = Val(Mid(FreonDataMaa, 41, 6))
            EntGas = Val(Mid(FreonDataMaa, 51, 6))
            PressSat = Val(Mid(FreonDataMaa, 11, 6))
            PressSatUp = Val(Mid(FreonDataUp, 11, 6))
            ARI.GasViscoPoise = ViscGas / 100000
            ARI.ViscoPoise = ViscLiq / 100000
            ARI.GasDensity = DensGas / 1000
            ARI.LiqDensity = DensLiq / 1000
            ARI.LiqHeatCapac = CpLiq / 4.1868 ' Cp liquido kcal
            ARI.CpRefGas = CpGas / 4.1868 ' Cp gas kcal
            ARI.LiqConduct = CondLiq / 1000 * 0.86 ' Q9
            ' mmH2o da saturaz temp erogaz 
            ARI.mH2oPerGrado = (PressSat - PressSatUp) * 101.972 / 1
            ' calore latente a saturazione
            ARI.EvapoDeltEnt = (EntGas - EntLiq) / 4.1868
            'calore da saturazione a fine compress.
            ARI.EnvelopDrop = 0
            ' FreonDJ is the latent heat plus gas Cp times how far TU lies above FluidSaturTemp.
            ' At TE = 40, EvapoDeltEnt = (419.43 - 256.41) / 4.1868 = 38.94 and CpRefGas = 1.1445
            ' / 4.1868 = 0.2734, so with TU 30 degrees above FluidSaturTemp, FreonDJ = 38.94 +
            ' 8.20 = 47.14. A TU below FluidSaturTemp makes the added term negative. This path
            ' leaves GasInFract, GasOutFract and InletSaturTemp as they were.
            ARI.FreonDJ = ARI.EvapoDeltEnt + ARI.CpRefGas * (ARI.TU - ARI.FluidSaturTemp)
            'calcolo pressione freon se temp free e incondensabili zero
            PressFreon = PressSat * 10
            ' Unlike the first branch, the design pressure comes from the TE row itself; at TE =
            ' 40 it is (10.166 - 1) * 1.15 = 10.541.
            Pressione = (PressFreon - 1) * 1.15
            ARI.PreMax = VirgP(Pressione)
            PsPrj = Val(ARI.PreMax)
            ' On the raw product this first exceeds 32 at the 85 row, where (29.258 - 1) * 1.15 =
            ' 32.50, so a TE of 85 or more ends here.
            If PsPrj > 32 Then 'gj.4.2
                ARI.ErCode = "084"
                ARI.ErMesg = "REFRIGERANT DATA NOT FOUND - Ps max"
                ARI.GasViscoPoise = 0
                ARI.ViscoPoise = 0
                ARI.GasDensity = 0
                ARI.LiqDensity = 0
                ARI.LiqConduct = 0
                ARI.CpRefGas = 0
                ARI.LiqHeatCapac = 0
                ARI.mH2oPerGrado = 0
                PressFreon = 0
                ARI.EvapoDeltEnt = 0
                ARI.FreonDJ = 0
                ARI.GasOutFract = 0
                ARI.EnvelopDrop = 0
                ARI.PreMax = ">>"
                ARI.TempMax = ">>"
                ARI.CatPed = "??"
                publicPrezzi.ExtraPED = 0
                Exit Sub
            End If
            ' Here the search starts at the TE row's own temperature instead of TE + 5.
            RowTemp = Val(Mid(FreonDataMaa, 1, 6))
            ' The raw product is 9.926 at the 38 row and 10.23 at the 39 row, so any TE up to 38
            ' takes the fixed values 10 and 42.
            If Val(ARI.PreMax) < 10 Then
                ARI.PreMax = "10"
                ARI.TempMax = "42"  'gj.4.2
                PsPrj = 10
                TsPrj = 42
            Else
                Do
                    RowTemp = RowTemp + 1
                    FreonDataPs = rArray(RowTemp + 21)
                    PresLoop = Val(Mid(FreonDataPs, 11, 6)) * 10 - 1
                    If PresLoop >= Val(ARI.PreMax) Or RowTemp > 90 Then Exit Do
                Loop
                ' With TE = 40 and PreMax reading 10.54, rows 41 to 44 give 9.441 up to 10.301 and
                ' row 45 gives 10.599, so the loop stops at 45 and TempMax is 44.
                RowTemp = RowTemp - 1
                Pressione = RowTemp
                ARI.TempMax = VirgP(Pressione)
                TsPrj = RowTemp
            End If
        End If

    End Sub

End Module
