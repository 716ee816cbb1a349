<?php
// Stand-in for the web site's PHP page that "Use PHP - File mode" pushes the timing to.
// Run it with php-cli: php -S 127.0.0.1:8080 -t stubs, and set "PHP web address" to
// http://127.0.0.1:8080/data.php. It checks the auth key against $authKey, decodes the Base64
// timing text, writes it to timing.txt beside this file and answers "success".
$authKey = 'mypassword';

if (!isset($_GET['auth'], $_GET['data']) || $_GET['auth'] !== $authKey) {
    echo 'wrong authentication key';
    exit;
}
$timing = base64_decode($_GET['data'], true);
if ($timing === false) {
    echo 'data is not Base64';
    exit;
}
file_put_contents(__DIR__ . '/timing.txt', $timing, LOCK_EX);
echo 'success';
